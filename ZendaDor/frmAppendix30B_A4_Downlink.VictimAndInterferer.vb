' Provides the property-grid side of the downlink form's input data: serialization and two type
' converters for the victim data class, and an interferer class that wraps notice, beam, group and
' emission sub-objects plus a frequency range and a note. An interferer is built either with empty
' sub-objects and a 3400–4200 MHz range, or by cloning the notice, beam, group and emission chain
' above a ResultDownlink's emission. Its grid helper methods each take a GridItem and choose the
' owning object by the parent property's name: "Notice", "Beam", "Group", "Emiss", or empty for
' top-level properties. Sub-object edits are passed on to that sub-object, while FreqData and Note
' are handled here against their stored defaults. The orbital-position event is hooked to the
' current Notice instance, so handlers must be removed before Notice is replaced and added again
' afterwards.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.Serialization

Imports System.Web.UI.WebControls
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Appendix30B_Annex4
Imports ZendaDor.Coordination.Appendix30B_Annex4.AdditionalInterferenceRoutines
Imports ZendaDor.Coordination.Data
Imports ZendaDor.WorldMap

Imports SourceGrid


Partial Public Class frmAppendix30B_A4_Downlink
    Inherits frmDock
    Implements frmDockInterface

#Region "gInputDataVictim"
    Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Writes each field under a short key: a number per field, "d" for its default, and "m"
        ''' for the maths entry of the frequency. Anything that reads this data back must use the
        ''' same keys, so renaming a key breaks data that was already written.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)
            info.AddValue("5", ES)
            info.AddValue("6", FreqData)
            info.AddValue("6d", FreqData_Default)
            info.AddValue("7", CObj(Freq_Value))
            info.AddValue("7d", CObj(Freq_Default))
            info.AddValue("7m", Freq_Maths)
            info.AddValue("8", Note)
            info.AddValue("8d", Note_Default)
        End Sub

        ''' <summary>
        ''' Expandable converter used by the grid for the nested parameter objects, so that each one
        ''' opens into its own properties.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As PropertyDescriptorCollection
                ' Values that are gUpdateView get UpdateView called before their property
                ' descriptors are listed, so the list reflects their current state each time the
                ' node is expanded.
                If TypeOf value Is gUpdateView Then
                    DirectCast(value, gUpdateView).UpdateView()
                End If
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

        ''' <summary>
        ''' Shows only the first line of a multi-line note in the grid cell. The full text stays in
        ''' the property and is edited through the multiline editor.
        ''' </summary>
        Public Class NoteConverter
            Inherits TypeConverter

            ''' <summary>
            ''' Any target type other than String, and any value that is not a String (including
            ''' Nothing, since TypeOf Nothing Is String is False), gives "(none)".
            ''' </summary>
            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                If destinationType Is GetType(String) AndAlso TypeOf value Is String Then
                    ' Split only breaks on CR+LF, so a note written with bare LF line breaks
                    ' appears as one line. Example: "Check beam" & vbCrLf & "second" gives "Check
                    ' beam".
                    Dim oLines As List(Of String) = Split(DirectCast(value, String), vbCrLf).ToList
                    If oLines Is Nothing OrElse oLines.Count = 0 Then
                        Return "(none)"
                    ElseIf oLines(0) = "" Then
                        ' An empty note splits into one empty string, so it ends up here and shows
                        ' as "(none)" and not as a blank cell.
                        Return "(none)"
                    Else
                        Return oLines(0)
                    End If
                Else
                    Return "(none)"
                End If
            End Function
        End Class
    End Class
#End Region
#Region "gInputDataInterefrer"

    <Serializable()> Partial Public Class gInputDataInterferer
        Implements System.Runtime.Serialization.ISerializable

        ' Notice section of Input data
        ' Active information
        <NonSerialized> Public Event MoveOrbitalPositionRoutine As EventHandler(Of Coordination.Data.gNoticeData.MoveEventArgs) ' Occurs when you need to move to Orbital Position data.

        ''' <summary>
        ''' Each nested parameter object appears under "Interferer Data" and expands through
        ''' modExpandableObjectConverter. Edits to its members come back with this property's name
        ''' as the parent name.
        ''' </summary>
        <Category("Interferer Data")> _
        <DisplayName("Network Parameters")> _
        <Description("Victim Network Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Shadows Property Notice As gNoticeData
        <Category("Interferer Data")> _
        <DisplayName("Beam Parameters")> _
        <Description("Victim Beam Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Shadows Property Beam As gBeamData
        <Category("Interferer Data")> _
        <DisplayName("Group Parameters")> _
        <Description("Group Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Shadows Property Group As gGroupData
        <Category("Interferer Data")> _
        <DisplayName("Emission Parameters")> _
        <Description("Interferer Emission Parameters.")> _
        <TypeConverter(GetType(modExpandableObjectConverter))> _
        Public Shadows Property Emiss As gEmissionData


        ''' <summary>
        ''' Top-level frequency range, edited with FrequencyEditor and shown through
        ''' FrequencyConverter. Its edits arrive with an empty parent name.
        ''' </summary>
        <Category("Interferer Data")>
        <DisplayName("Frequency Range")>
        <Description("Frequency data.")>
        <Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(FrequencyConverter))>
        Public Property FreqData As Frequencies

        ''' <summary>
        ''' Default range used by ResetFreqData, ShouldSerializeFreqData and ResetValueString. Both
        ''' constructors set it at the same moment as FreqData.
        ''' </summary>
        Public FreqData_Default As Frequencies

        ''' <summary>
        ''' Found by name through reflection when PropertyDescriptor.ShouldSerializeValue runs for
        ''' FreqData. It returns True when the current range equals the default.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean
            Return FreqData.Equals(FreqData_Default)
        End Function

        ''' <summary>
        ''' Found by name through reflection when PropertyDescriptor.ResetValue runs for FreqData.
        ''' It builds a new Frequencies from the default's Data with False and 0L, so the stored
        ''' default object is not shared with FreqData.
        ''' </summary>
        Private Sub ResetFreqData()
            FreqData = New Frequencies(FreqData_Default.Data, False, 0L)
        End Sub

        ''' <summary>
        ''' Any Frequencies instance is accepted. A value of any other type, or Nothing, shows a
        ''' warning and returns False, which makes ValidateUpdate put the old value back.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
            If TypeOf objValue Is Frequencies Then
                Return True
            Else
                Main.MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataInterferer.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Return False
            End If
        End Function

        <Category("Interferer Data")>
        <DisplayName("Note")>
        <Description("Note - provides a place to create notes associated with this data.")>
        <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(NoteConverter))>
        Public Property Note As String

        ''' <summary>
        ''' Neither constructor sets this field, so it stays Nothing unless copied by Clone.
        ''' ResetValueString shows Nothing as an empty string.
        ''' </summary>
        Private Note_Default As String

        ''' <summary>
        ''' Found by name through reflection for the Note property. It compares the current note
        ''' with Note_Default using VB string equality, under which Nothing and "" are equal.
        ''' </summary>
        Private Function ShouldSerializeNote() As Boolean
            Return Note = Note_Default
        End Function

        Private Sub ResetNote()
            Note = Note_Default
        End Sub

        ''' <summary>
        ''' Notes are free text, so every value is accepted, including Nothing.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Builds empty notice, beam, group and emission data and a single 3400–4200 MHz range.
        ''' Note and Note_Default stay Nothing.
        ''' </summary>
        Public Sub New()
            'Active information
            Notice = New gNoticeData(New cNoticeData)
            Beam = New gBeamData(New cBeamData)
            Group = New gGroupData(New cGroupData)
            Emiss = New gEmissionData(New cEmissionData)

            ' FreqData_Default is taken as a clone straight after FreqData is built, so the two
            ' start equal but are separate objects.
            FreqData = New Frequencies(New List(Of Frequency)({New Frequency("3400", "4200", Frequency.enumType.MHz)}), True, 0L)
            FreqData_Default = FreqData.Clone
        End Sub
        ''' <summary>
        ''' Copies the interferer's input from a downlink result. Everything is cloned, so edits in
        ''' the grid do not reach the result's own objects.
        ''' </summary>
        Public Sub New(ByVal obj As ResultDownlink)
            ' The result's emission sits under a group, which sits under a beam, which sits under
            ' a notice. Walking up through Parent gives each level of that chain.
            Dim n As Coordination.Data.cNoticeData = obj.iEmiss.Parent.Parent.Parent.Clone
            Dim b As Coordination.Data.cBeamData = obj.iEmiss.Parent.Parent.Clone
            ' Prevent Diagram Conflict
            b.Diagrams = Nothing
            Dim g As Coordination.Data.cGroupData = obj.iEmiss.Parent.Clone
            Dim e As Coordination.Data.cEmissionData = obj.iEmiss.Clone

            ' Clone Input Data
            Notice = New gNoticeData(n)
            Beam = New gBeamData(b)
            Group = New gGroupData(g)
            Emiss = New gEmissionData(e)

            ' Both the range and its default come from separate clones of the group's frequency
            ' list, so resetting later returns to the result's frequencies.
            FreqData = g.Freq.Clone
            FreqData_Default = g.Freq.Clone
        End Sub
        ''' <summary>
        ''' Clears the show flags for notice type, both longitudinal tolerances, plan ID, beam
        ''' direction, diagrams and steerability, group noise, SA number and polarisation, and
        ''' emission power, PSD, type, necessary bandwidth and C/N. All other flags keep their
        ''' values.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False
            Notice.showLongitudinalToleranceWest = False
            Notice.showLongitudinalToleranceEast = False
            Notice.showPlanID = False
            Beam.showDirection = False
            Beam.showDiagrams = False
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

        End Sub
        ''' <summary>
        ''' The New call first builds default sub-objects and a default range, and these are then
        ''' overwritten. Event handlers are not copied, so a clone needs its own AddEventHandlers
        ''' call.
        ''' </summary>
        Public Function Clone() As gInputDataInterferer
            Dim o As New gInputDataInterferer
            With o
                'Active information
                .Notice = Notice.Clone
                .Beam = Beam.Clone
                .Group = Group.Clone
                .Emiss = Emiss.Clone


                ' The ranges are rebuilt from their Data lists with False and 0L rather than
                ' cloned. A missing range or list stays Nothing in the copy.
                If FreqData IsNot Nothing AndAlso FreqData.Data IsNot Nothing Then
                    .FreqData = New Frequencies(FreqData.Data, False, 0L)
                Else
                    .FreqData = Nothing
                End If
                If FreqData_Default IsNot Nothing AndAlso FreqData_Default.Data IsNot Nothing Then
                    .FreqData_Default = New Frequencies(FreqData_Default.Data, False, 0L)
                Else
                    .FreqData_Default = Nothing
                End If
                ' Note_Default is private, but it can be copied here because o is the same class.
                .Note = Note
                .Note_Default = Note_Default
            End With
            Return o
        End Function
        ''' <summary>
        ''' Merges the report variables of all four sub-objects, each asked with the prefix "I",
        ''' into one dictionary. FreqData and Note are not included.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim oResult As New Dictionary(Of String, String)

            ' The order is Notice, Beam, Group, Emiss, and the first key wins. A key already added
            ' by an earlier sub-object keeps its earlier value.
            For Each kvp In Notice.ReportVariables("I")
                If Not oResult.ContainsKey(kvp.Key) Then oResult.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Beam.ReportVariables("I")
                If Not oResult.ContainsKey(kvp.Key) Then oResult.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Group.ReportVariables("I")
                If Not oResult.ContainsKey(kvp.Key) Then oResult.Add(kvp.Key, kvp.Value)
            Next
            For Each kvp In Emiss.ReportVariables("I")
                If Not oResult.ContainsKey(kvp.Key) Then oResult.Add(kvp.Key, kvp.Value)
            Next

            Return oResult
        End Function
        ''' <summary>
        ''' Checks a grid edit after it has been applied and returns whether it was accepted. The
        ''' parent property's name decides which object judges the edit.
        ''' </summary>
        Public Function ValidateUpdate(ByVal obj As Windows.Forms.PropertyValueChangedEventArgs) As Boolean
            Dim sPropertyName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim sParentPropertyName As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                sParentPropertyName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            End If
            Dim oValue As Object = obj.ChangedItem.Value
            Dim bResult As Boolean = False
            ' Example: editing Gain under Beam Parameters gives the parent name "Beam", so
            ' gBeamData.ValidateUpdate decides. Any rollback for a nested edit is left to that
            ' sub-object.
            Select Case sParentPropertyName
                Case "Notice"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gNoticeData Then
                        bResult = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
                    End If
                Case "Beam"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gBeamData Then
                        bResult = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
                    End If
                Case "Group"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gGroupData Then
                        bResult = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
                    End If
                Case "Emiss"
                    If TypeOf (obj.ChangedItem.Parent.Value) Is gEmissionData Then
                        bResult = DirectCast(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
                    End If
                ' An empty parent name means a top-level property of this class, either FreqData
                ' or Note.
                Case ""
                    Select Case sPropertyName
                        Case "FreqData"
                            bResult = ValidateUpdateFreqData(oValue)
                        Case "Note"
                            bResult = ValidateUpdateNote(oValue)
                        Case Else
                            ' Any other top-level property name is refused with an error dialog.
                            ' Its second button, "Contact Support", opens a support request that
                            ' names the property.
                            Dim oResponse As frmMessage.enumButton = Main.MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False)
                            ' Button2 is the "Contact Support" button given to the dialog above.
                            If oResponse = frmMessage.enumButton.Button2 Then
                                Dim sSubject As String = "ZendaDor Support Request"
                                Dim sBody As String = "Error Message: frmAppendix30B_A4_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue." & " Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Main.ContactSupport(sSubject, sBody)
                            End If
                            bResult = False
                    End Select
                    ' A rejected top-level edit is undone by writing OldValue back through the
                    ' property descriptor, so the grid and the object agree again.
                    If Not bResult Then obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                ' Parent names deeper than the four sub-objects, for example a member nested
                ' inside one of them, get the same error. They return False without any rollback
                ' here.
                Case Else
                    Dim oResponse As frmMessage.enumButton = Main.MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False)
                    If oResponse = frmMessage.enumButton.Button2 Then
                        Dim sSubject As String = "ZendaDor Support Request"
                        Dim sBody As String = "Error Message: frmAppendix30B_A4_Downlink.gInputDataInterferer.ValidateUpdate.UnknownValue." & " Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Main.ContactSupport(sSubject, sBody)
                    End If
                    bResult = False
            End Select
            Return bResult
        End Function
        ''' <summary>
        ''' Only the sub-object that owns the selected item gets that item, and the other two get
        ''' Nothing, so at most one of Beam, Group and Emiss holds a selection at a time. Notice is
        ''' never told about the selection.
        ''' </summary>
        Public Sub UpdateSelected(ByVal obj As Windows.Forms.GridItem)
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is gBeamData Then Beam.UpdateSelected(obj) Else Beam.UpdateSelected(Nothing)
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is gGroupData Then Group.UpdateSelected(obj) Else Group.UpdateSelected(Nothing)
            If obj IsNot Nothing AndAlso TypeOf (obj.Parent.Value) Is gEmissionData Then Emiss.UpdateSelected(obj) Else Emiss.UpdateSelected(Nothing)
        End Sub
        ''' <summary>
        ''' Returns True only for Notice.OrbitalPosition, Beam.Gain, Emiss.PSDoverBW and
        ''' Emiss.PSDoverNBW. Every other property, including all Group members, gives False.
        ''' </summary>
        Public Function RequiresUpdate(ByVal obj As Windows.Forms.GridItem) As Boolean
            Dim sPropertyName As String = obj.PropertyDescriptor.Name
            Dim sParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                sParentPropertyName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case sParentPropertyName
                Case "Notice"
                    Select Case sPropertyName
                        Case "OrbitalPosition"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case "Beam"
                    Select Case sPropertyName
                        Case "Gain"
                            Return True
                        Case Else
                            Return False
                    End Select
                Case "Group"
                    Select Case sPropertyName
                        Case Else
                            Return False
                    End Select
                Case "Emiss"
                    Select Case sPropertyName
                        Case "PSDoverBW", "PSDoverNBW"
                            Return True
                        Case Else
                            Return False
                    End Select
                ' The FreqData and Note cases are empty and fall through to the final False, so
                ' top-level edits never ask for an update.
                Case ""
                    Select Case sPropertyName
                        Case "FreqData"

                        Case "Note"

                        Case Else
                    End Select
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Builds an undo label in the form "&lt;preFix&gt; Interferer &lt;display name&gt;",
        ''' taking the display name from the owning sub-object's PropertyName. It returns "" when no
        ''' label applies.
        ''' </summary>
        Public Function UndoLabel(ByVal obj As Windows.Forms.GridItem, ByVal preFix As String) As String
            Dim sPropertyName As String = obj.PropertyDescriptor.Name
            Dim sParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                sParentPropertyName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case sParentPropertyName
                Case "Notice"
                    Select Case sPropertyName
                        Case "OrbitalPosition"
                            ' Note, Orbital Position Movement should not be added to undo list
                        Case Else
                            If TypeOf (obj.Parent.Value) Is gNoticeData Then
                                Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(sPropertyName)
                            End If
                    End Select
                Case "Beam"
                    Select Case sPropertyName
                        Case Else
                            If TypeOf (obj.Parent.Value) Is gBeamData Then
                                Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(sPropertyName)
                            End If
                    End Select
                Case "Group"
                    Select Case sPropertyName
                        Case Else
                            If TypeOf (obj.Parent.Value) Is gGroupData Then
                                Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(sPropertyName)
                            End If
                    End Select
                Case "Emiss"
                    Select Case sPropertyName
                        Case Else
                            If TypeOf (obj.Parent.Value) Is gEmissionData Then
                                Return preFix & " Interferer " & DirectCast(obj.Parent.Value, gEmissionData).PropertyName(sPropertyName)
                            End If
                    End Select
                Case ""
                    Select Case sPropertyName
                        ' Example: preFix "Change" with FreqData gives "Change Interferer
                        ' Frequency Data".
                        Case "FreqData"
                            Return preFix & " Interferer Frequency Data"
                        Case "Note"
                            Return preFix & " Interferer Note"
                    End Select
            End Select
            ' This is reached by OrbitalPosition, by unknown names, and by a parent whose value is
            ' not the expected type.
            Return ""
        End Function

        ''' <summary>
        ''' Runs the descriptor's ShouldSerializeValue against the object that owns the property.
        ''' For top-level items that reaches ShouldSerializeFreqData or ShouldSerializeNote on this
        ''' class.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As Windows.Forms.GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim sParentPropertyName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                    sParentPropertyName = obj.Parent.PropertyDescriptor.Name
                End If
                Select Case sParentPropertyName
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
            ' With no item, no descriptor or an unknown parent name, the value is treated as one
            ' to serialize.
            Return True
        End Function
        ''' <summary>
        ''' Returns the text of the value that a reset would restore, so the grid can display it.
        ''' Sub-object properties are answered by that sub-object.
        ''' </summary>
        Public Function ResetValueString(ByVal obj As System.Windows.Forms.GridItem) As String
            Dim sPropertyName As String = obj.PropertyDescriptor.Name
            Dim sParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                sParentPropertyName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case sParentPropertyName
                Case "Notice"
                    Return Notice.ResetValueString(obj)
                Case "Beam"
                    Return Beam.ResetValueString(obj)
                Case "Group"
                    Return Group.ResetValueString(obj)
                Case "Emiss"
                    Return Emiss.ResetValueString(obj)
                Case ""
                    Select Case sPropertyName
                        Case "FreqData"
                            ' A new FrequencyConverter turns the default range into the same text
                            ' the grid shows for FreqData.
                            Return (New FrequencyConverter).ConvertToString(FreqData_Default)
                        Case "Note"
                            ' A Nothing default is shown as an empty string.
                            Return If(Note_Default, "")
                        Case Else
                            Return ""
                    End Select
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' The descriptor's ResetValue runs against the owning object. For top-level items it calls
        ''' ResetFreqData or ResetNote through reflection. Unknown parent names do nothing.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As Windows.Forms.GridItem)
            Dim sParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
                sParentPropertyName = obj.Parent.PropertyDescriptor.Name
            End If
            Select Case sParentPropertyName
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Group)
                Case "Emiss"
                    obj.PropertyDescriptor.ResetValue(Emiss)
                ' This class itself owns the top-level properties, so Me is passed here.
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select
        End Sub

        ''' <summary>
        ''' Hooks the current Notice instance. Call it after Notice is set or replaced, for example
        ''' on a clone, or its orbital-position requests reach no handler.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Detaches the handler only from the Notice instance held now. It must run before Notice
        ''' is replaced, or the old instance keeps the handler.
        ''' </summary>
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
    End Class
#End Region

End Class
