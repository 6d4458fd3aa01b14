' Holds the victim side of an uplink interference case as a set of records edited in a property
' grid, and routes grid actions to the record that owns the edited row. Five wrapped records
' (notice, beam, group, emission and earth station) sit beside top-level frequency and note
' fields. Most methods read the parent row's property name from a GridItem and hand off to that
' record, handling only the top-level fields themselves. The analysed frequency is kept three
' ways: Freq is the text the grid shows, Freq_Value is the parsed number and Freq_Maths is any
' expression it came from, and ValidateUpdateFreq and UpdateSelected keep them in step.
' Orbital-position move events from the notice record are re-raised by this object once
' AddEventHandlers has been called.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock
    Implements frmDockInterface

#Region "Appendix5 Class"

    Partial Public Class gInputDataVictim
        Implements ISerializable

        ''' <summary>
        ''' The property descriptor's Reset naming convention finds this method, so ResetValue on
        ''' the top-level Freq row lands here. It restores the shown text, the expression and the
        ''' number together so they cannot disagree.
        ''' </summary>
        Private Sub ResetFreq()
            Freq = Freq_Default.ToString
            Freq_Maths = ""
            Freq_Value = Freq_Default
        End Sub
        ''' <summary>
        ''' Runs after the grid has already written the new text to Freq, and sets Freq_Value and
        ''' Freq_Maths from that text. A False result makes ValidateUpdate write the old value back.
        ''' For example, typing 3500 leaves Freq_Maths empty and Freq_Value at 3500. Text accepted
        ''' as an expression keeps the text in Freq_Maths and stores its result as a Single.
        ''' </summary>
        Private Function ValidateUpdateFreq(objValue As Object) As Boolean
            ' Blank input is accepted and leaves the frequency without a value instead of failing.
            If IsNothing(objValue) OrElse objValue.ToString = "" Then
                Freq_Maths = ""
                Freq_Value = New Nullable(Of Single)
            Else
                Dim val As String = objValue.ToString
                ' Expressions are tried before plain numbers. A parse failure shows a message and
                ' leaves Freq_Value and Freq_Maths as they were, because both are set only on
                ' success.
                If Coordination.Data.CommonRoutines.IsMathsExpression(val) Then
                    Dim dblResult As Double? = Coordination.Data.CommonRoutines.MathsParse(val)
                    If dblResult.HasValue Then
                        Freq_Maths = val
                        ' The Double result is narrowed to Single, so any precision beyond Single
                        ' is lost.
                        Freq_Value = New Nullable(Of Single)(CType(dblResult.Value, Single))
                    Else
                        Main.MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Frequency.", frmMessage.enumButton.Button1, "OK")
                        Return False
                    End If
                Else
                    Dim Result As Single
                    ' TryParse reads the text with the current culture's number format.
                    If Single.TryParse(val, Result) Then
                        ' Clearing Freq_Maths stops UpdateSelected from showing an older
                        ' expression for what is now a plain number.
                        Freq_Maths = ""
                        Freq_Value = New Nullable(Of Single)(Result)
                    Else
                        Main.MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency must be a numeric value.", frmMessage.enumButton.Button1, "OK")
                        Return False
                    End If
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Shown in the Victim Data category with a multi-line text editor, and NoteConverter turns
        ''' the note to and from the row's text.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Note")>
        <Description("Note - provides a place to create notes associated with this data.")>
        <TypeConverter(GetType(gInputDataVictim.NoteConverter))>
        <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
        Public Property Note As String
            Get
                Return _Note
            End Get
            Set(value As String)
                _Note = value
            End Set
        End Property
        Private _Note As String
        Private Function ShouldSerializeNote() As Boolean
            Return (Note = Note_Default)
        End Function
        ''' <summary>
        ''' Reached through ResetValue on the top-level Note row, the same way ResetFreq is.
        ''' </summary>
        Private Sub ResetNote()
            Note = Note_Default
        End Sub
        ''' <summary>
        ''' Any note text is accepted, so a Note edit is never reverted.
        ''' </summary>
        Private Function ValidateUpdateNote(objValue As Object) As Boolean
            Return True
        End Function
        'required for ISerializable
        Protected Sub New(ByVal info As SerializationInfo,
                          ByVal context As StreamingContext)
            ' Rebuilds the object from numbered keys, and each key and type must match the ones
            ' used when the object was saved, or saved data will not load. The records come back
            ' already wrapped, not built from raw data as in the other constructors.
            Notice = info.GetValue("1", GetType(Coordination.Data.gNoticeData))
            Beam = info.GetValue("2", GetType(Coordination.Data.gBeamData))
            Group = info.GetValue("3", GetType(Coordination.Data.gGroupData))
            Emiss = info.GetValue("4", GetType(Coordination.Data.gEmissionData))
            ES = info.GetValue("5", GetType(Coordination.Data.gAssociatedEarthStationData))

            ' The keys ending in "d" hold defaults and "7m" holds the expression text, so reset
            ' targets and the expression survive a save.
            FreqData = info.GetValue("6", GetType(Frequencies))
            FreqData_Default = info.GetValue("6d", GetType(Frequencies))
            Freq_Value = info.GetValue("7", GetType(Single?))
            Freq_Default = info.GetValue("7d", GetType(Single?))
            Freq_Maths = info.GetValue("7m", GetType(String))
            ' Freq is rebuilt from the number, not from Freq_Maths, so the expression reappears
            ' only when UpdateSelected selects the Freq row. A frequency with no value gives empty
            ' text.
            Freq = Freq_Value.ToString

            Note = info.GetValue("8", GetType(String))
            Note_Default = info.GetValue("8d", GetType(String))
        End Sub
        ''' <summary>
        ''' Builds empty records and a single 3400 to 4200 MHz frequency range, and the analysed
        ''' frequency and its default start at 3400, the lower end of that range. Clone also starts
        ''' from this constructor and then overwrites each field.
        ''' </summary>
        Public Sub New()
            'create new record
            Notice = New Coordination.Data.gNoticeData(New Coordination.Data.cNoticeData)
            Beam = New Coordination.Data.gBeamData(New Coordination.Data.cBeamData)
            Group = New Coordination.Data.gGroupData(New Coordination.Data.cGroupData)
            Emiss = New Coordination.Data.gEmissionData(New Coordination.Data.cEmissionData)
            ES = New Coordination.Data.gAssociatedEarthStationData(New Coordination.Data.cAssociatedEarthStationData)
            FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True)
            FreqData_Default = FreqData.Clone
            Freq_Default = 3400
            Freq_Value = 3400
            Freq = Freq_Value.ToString
        End Sub
        ''' <summary>
        ''' Builds the victim from an analysis result. The emission's parent chain gives the group,
        ''' the beam above it and the notice above that, and each is cloned before it is wrapped.
        ''' Because the locals share the property names, Me. is needed below to reach the
        ''' properties.
        ''' </summary>
        Public Sub New(obj As Coordination.Appendix30B_Annex4.ResultUplink)
            Dim Notice As Coordination.Data.cNoticeData = obj.vEmiss.Parent.Parent.Parent.Clone
            Dim Beam As Coordination.Data.cBeamData = obj.vEmiss.Parent.Parent.Clone
            ' Diagrams are cleared on the copy returned by Clone, before it is wrapped.
            Beam.Diagrams = Nothing
            Dim Group As Coordination.Data.cGroupData = obj.vEmiss.Parent.Clone
            Dim Emiss As Coordination.Data.cEmissionData = obj.vEmiss.Clone
            Dim ES As Coordination.Data.cAssociatedEarthStationData = obj.vES.Clone

            Me.Notice = New Coordination.Data.gNoticeData(Notice)
            Me.Beam = New Coordination.Data.gBeamData(Beam)
            Me.Group = New Coordination.Data.gGroupData(Group)
            Me.Emiss = New Coordination.Data.gEmissionData(Emiss)
            Me.ES = New Coordination.Data.gAssociatedEarthStationData(ES)

            ' Group here is the local cGroupData, so its own frequency ranges become both the
            ' current and the default FreqData.
            Me.FreqData = Group.Freq.Clone
            Me.FreqData_Default = Group.Freq.Clone
            ' The analysed frequency starts at the overlap of the result's frequencies, taken in
            ' MHz and narrowed to Single. Value and default are set alike, so a reset returns to
            ' this overlap.
            Me.Freq_Default = CType(obj.freq.overlap(Frequency.enumType.MHz), Single)
            Me.Freq_Value = CType(obj.freq.overlap(Frequency.enumType.MHz), Single)
            Me.Freq = Me.Freq_Value.ToString
        End Sub
        ''' <summary>
        ''' Turns off rows in the wrapped records that this form does not use. It must run after the
        ''' records exist, because it writes straight to each one.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            Notice.showNoticeType = False
            Notice.showLongitudinalToleranceEast = False
            Notice.showLongitudinalToleranceWest = False

            Beam.showDirection = False
            Beam.showDiagrams = False
            Beam.showIsSteerable = False

            Group.showSANumber = False
            Group.showPolarisation = False
            Group.showPolarisationAngle = False

            Emiss.showMaxPower = False
            Emiss.showMaxPSD = False
            Emiss.showMinPower = False
            Emiss.showMinPSD = False
            Emiss.showEmissionType = False
            Emiss.showNecessaryBW = False
            Emiss.showCN = False

            ES.showESType = False
            ES.showLocation = False
            ES.showNoise = False
            ES.showRefSitSE = False
        End Sub
        ''' <summary>
        ''' Merges the report variables of the five records in the order notice, beam, group,
        ''' emission, earth station. When two records give the same key, the earlier one wins and
        ''' later ones are dropped instead of raising a duplicate-key error.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim myDictionary As New Dictionary(Of String, String)
            For Each valpair In Notice.ReportVariables("V")
                If myDictionary.ContainsKey(valpair.Key) = False Then myDictionary.Add(valpair.Key, valpair.Value)
            Next
            For Each valpair In Beam.ReportVariables("V")
                If myDictionary.ContainsKey(valpair.Key) = False Then myDictionary.Add(valpair.Key, valpair.Value)
            Next
            For Each valpair In Group.ReportVariables("V")
                If myDictionary.ContainsKey(valpair.Key) = False Then myDictionary.Add(valpair.Key, valpair.Value)
            Next
            For Each valpair In Emiss.ReportVariables("V")
                If myDictionary.ContainsKey(valpair.Key) = False Then myDictionary.Add(valpair.Key, valpair.Value)
            Next
            For Each valpair In ES.ReportVariables("V")
                If myDictionary.ContainsKey(valpair.Key) = False Then myDictionary.Add(valpair.Key, valpair.Value)
            Next
            Return myDictionary
        End Function
        ''' <summary>
        ''' Builds a copy through the default constructor, so its 3400 MHz starting values are made
        ''' and then overwritten. Missing frequency data, or data whose list is Nothing, becomes
        ''' Nothing in the copy. Event handlers are not carried over, so AddEventHandlers must be
        ''' called on the copy.
        ''' </summary>
        Public Function Clone() As gInputDataVictim
            Dim newParent As New gInputDataVictim
            With newParent
                .Notice = Me.Notice.Clone
                .Beam = Me.Beam.Clone
                .Group = Me.Group.Clone
                .Emiss = Me.Emiss.Clone
                .ES = Me.ES.Clone

                If Me.FreqData IsNot Nothing AndAlso Me.FreqData.Data IsNot Nothing Then .FreqData = New Frequencies(Me.FreqData.Data, False) Else .FreqData = Nothing
                If Me.FreqData_Default IsNot Nothing AndAlso Me.FreqData_Default.Data IsNot Nothing Then .FreqData_Default = New Frequencies(Me.FreqData_Default.Data, False) Else .FreqData_Default = Nothing
                .Freq = Me.Freq
                .Freq_Default = Me.Freq_Default
                .Freq_Maths = Me.Freq_Maths
                .Freq_Value = Me.Freq_Value
                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With
            Return newParent
        End Function
        ''' <summary>
        ''' Handles a value change from the grid, which arrives after the new value is already in
        ''' place. The parent row's name picks the owner. Edits inside a record go to that record's
        ''' own ValidateUpdate, and top-level edits are checked here. An unexpected parent gives an
        ''' error message and False.
        ''' </summary>
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            Dim strPropertyName As String = obj.ChangedItem.PropertyDescriptor.Name
            Dim strParentPropertyName As String = ""
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then strParentPropertyName = obj.ChangedItem.Parent.PropertyDescriptor.Name
            Dim objValue As Object = obj.ChangedItem.Value
            ' The function name holds the result and starts at False, so a record row whose parent
            ' value has the wrong type fails without a message.
            ValidateUpdate = False
            Select Case strParentPropertyName
                Case "Notice"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gNoticeData Then
                        ValidateUpdate = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gNoticeData).ValidateUpdate(obj)
                    Else
                        'do nothing
                    End If
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gBeamData Then
                        ValidateUpdate = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gBeamData).ValidateUpdate(obj)
                    Else
                        'do nothing
                    End If
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gGroupData Then
                        ValidateUpdate = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gGroupData).ValidateUpdate(obj)
                    Else
                        'do nothing
                    End If
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gEmissionData Then
                        ValidateUpdate = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gEmissionData).ValidateUpdate(obj)
                    Else
                        'do nothing
                    End If
                Case "ES"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gAssociatedEarthStationData Then
                        ValidateUpdate = CType(obj.ChangedItem.Parent.Value, Coordination.Data.gAssociatedEarthStationData).ValidateUpdate(obj)
                    Else
                        'do nothing
                    End If
                ' Top-level rows sit under a category item that has no property descriptor, so
                ' their parent name stays the empty string set above.
                Case ""
                    Select Case strPropertyName
                        Case "FreqData" : ValidateUpdate = ValidateUpdateFreqData(objValue)
                        Case "Freq" : ValidateUpdate = ValidateUpdateFreq(objValue)
                        Case "Note" : ValidateUpdate = ValidateUpdateNote(objValue)
                        Case Else
                            ' Button2 is the Contact Support button, which sends the property name
                            ' to support. Either way the edit fails.
                            If Main.MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                                Dim strSubject As String = "ZendaDor Support Request"
                                Dim strMessage As String = "Error Message: frmAppendix30B_A4_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Main.ContactSupport(strSubject, strMessage)
                            End If
                            ValidateUpdate = False
                    End Select
                    ' Only top-level failures are undone here, by writing OldValue back through
                    ' the descriptor. For Freq, that passes the old text through its setter again.
                    If ValidateUpdate = False Then
                        'failed update, reset changed value
                        obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                    End If
                ' A parent that is neither one of the five records nor the top level reports an
                ' error and returns at once, without writing the old value back.
                Case Else
                    'Bug - notify and provide support link
                    If Main.MessageBox(Nothing, "frmAppendix30B_A4_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support") = frmMessage.enumButton.Button2 Then
                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strMessage As String = "Error Message: frmAppendix30B_A4_Uplink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Main.ContactSupport(strSubject, strMessage)
                    End If
                    'failed to update
                    Return False
            End Select
            Return ValidateUpdate
        End Function
        ''' <summary>
        ''' Called when the grid selection changes. Each of the beam, group, emission and
        ''' earth-station records receives the item when the item sits under that record, and
        ''' Nothing otherwise. Notice takes no part in this.
        ''' </summary>
        Public Sub UpdateSelected(obj As GridItem)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gBeamData Then
                Me.Beam.UpdateSelected(obj)
            Else
                'set in case not the current parent. - no need to reset child objects as these are updated on a value change
                Me.Beam.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gGroupData Then
                Me.Group.UpdateSelected(obj)
            Else
                'set in case not the current parent. - no need to reset child objects as these are updated on a value change
                Me.Group.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gEmissionData Then
                Me.Emiss.UpdateSelected(obj)
            Else
                'set in case not the current parent. - no need to reset child objects as these are updated on a value change
                Me.Emiss.UpdateSelected(Nothing)
            End If
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gAssociatedEarthStationData Then
                Me.ES.UpdateSelected(obj)
            Else
                'set in case not the current parent. - no need to reset child objects as these are updated on a value change
                Me.ES.UpdateSelected(Nothing)
            End If

            ' Selecting the Freq row while an expression is stored shows the expression for
            ' editing, and any other selection shows the number. So after an expression is
            ' entered, the row shows its computed value once another row is selected, and shows
            ' the expression again when Freq is reselected.
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Freq" AndAlso Me.Freq_Maths <> "" Then
                Me.Freq = Me.Freq_Maths
            Else
                Me.Freq = Me.Freq_Value.ToString
            End If

        End Sub
        ''' <summary>
        ''' Returns True only for orbital position, beam gain, group noise, the two PSD rows, the
        ''' earth station's CoAntenna and the analysed frequency. FreqData, Note and every other row
        ''' give False. obj and its PropertyDescriptor must not be Nothing.
        ''' </summary>
        Public Function RequiresUpdate(obj As GridItem) As Boolean
            Dim strPropertyName As String = obj.PropertyDescriptor.Name
            Dim strParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then strParentPropertyName = obj.Parent.PropertyDescriptor.Name
            Select Case strParentPropertyName
                Case "Notice"
                    Select Case strPropertyName
                        Case "OrbitalPosition" : Return True
                    End Select
                Case "Beam"
                    Select Case strPropertyName
                        Case "Gain" : Return True
                    End Select
                Case "Group"
                    Select Case strPropertyName
                        Case "Noise" : Return True
                    End Select
                Case "Emiss"
                    Select Case strPropertyName
                        Case "PSDoverBW", "PSDoverNBW" : Return True
                    End Select
                Case "ES"
                    Select Case strPropertyName
                        Case "CoAntenna" : Return True
                    End Select
                Case ""
                    Select Case strPropertyName
                        Case "FreqData" 'do nothing
                        Case "Freq" : Return True
                        Case "Note" 'do nothing
                    End Select
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Builds an undo caption from preFix and the owning record's display name for the
        ''' property. For example, preFix "Change" on the beam's Gain row gives "Change Victim "
        ''' followed by the name the beam record returns. Notice's OrbitalPosition, a parent of the
        ''' wrong type and unknown rows give the empty string.
        ''' </summary>
        Public Function UndoLabel(obj As GridItem, preFix As String) As String
            Dim strPropertyName As String = obj.PropertyDescriptor.Name
            Dim strParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then strParentPropertyName = obj.Parent.PropertyDescriptor.Name
            Select Case strParentPropertyName
                Case "Notice"
                    If strPropertyName <> "OrbitalPosition" AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gNoticeData Then
                        Return preFix & " Victim " & CType(obj.Parent.Value, Coordination.Data.gNoticeData).PropertyName(strPropertyName)
                    End If
                Case "Beam"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gBeamData Then
                        Return preFix & " Victim " & CType(obj.Parent.Value, Coordination.Data.gBeamData).PropertyName(strPropertyName)
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gGroupData Then
                        Return preFix & " Victim " & CType(obj.Parent.Value, Coordination.Data.gGroupData).PropertyName(strPropertyName)
                    End If
                Case "Emiss"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gEmissionData Then
                        Return preFix & " Victim " & CType(obj.Parent.Value, Coordination.Data.gEmissionData).PropertyName(strPropertyName)
                    End If
                Case "ES"
                    If TypeOf obj.Parent.Value Is Coordination.Data.gAssociatedEarthStationData Then
                        Return preFix & " Victim " & CType(obj.Parent.Value, Coordination.Data.gAssociatedEarthStationData).PropertyName(strPropertyName)
                    End If
                Case ""
                    Select Case strPropertyName
                        Case "FreqData" : Return preFix & " Victim Frequency Data"
                        ' The analysed frequency's label leaves out "Victim", unlike the other
                        ' top-level rows.
                        Case "Freq" : Return preFix & " Analysed Frequency"
                        Case "Note" : Return preFix & " Victim Note"
                    End Select
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Asks the property descriptor whether the row's value would be serialized, checked
        ''' against the record that owns the row. For top-level rows it checks this object, which
        ''' reaches ShouldSerializeNote for the Note row. With no descriptor or an unknown parent,
        ''' it answers True.
        ''' </summary>
        Public Function ShouldSerializeValue(obj As GridItem) As Boolean
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
                Dim strParentPropertyName As String = ""
                If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then strParentPropertyName = obj.Parent.PropertyDescriptor.Name
                Select Case strParentPropertyName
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
        ''' Gives the text a reset would restore without resetting anything. Records answer for
        ''' their own rows, and top-level rows format their stored defaults through
        ''' FrequencyConverter, plain ToString or NoteConverter. Unknown rows give the empty string.
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String
            Dim strPropertyName As String = obj.PropertyDescriptor.Name
            Dim strParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then strParentPropertyName = obj.Parent.PropertyDescriptor.Name
            Select Case strParentPropertyName
                Case "Notice" : Return Me.Notice.ResetValueString(obj)
                Case "Beam" : Return Me.Beam.ResetValueString(obj)
                Case "Group" : Return Me.Group.ResetValueString(obj)
                Case "Emiss" : Return Me.Emiss.ResetValueString(obj)
                Case "ES" : Return Me.ES.ResetValueString(obj)
                Case ""
                    Select Case strPropertyName
                        Case "FreqData" : Return New Coordination.Data.FrequencyConverter().ConvertToString(Me.FreqData_Default)
                        Case "Freq" : Return Me.Freq_Default.ToString
                        Case "Note" : Return New gInputDataVictim.NoteConverter().ConvertToString(Me.Note_Default)
                    End Select
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Resets through the descriptor on the object that owns the row, which for the top-level
        ''' Freq and Note rows calls ResetFreq and ResetNote. An unknown parent leaves everything
        ''' unchanged.
        ''' </summary>
        Public Sub ResetValue(obj As GridItem)
            Dim strParentPropertyName As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then strParentPropertyName = obj.Parent.PropertyDescriptor.Name
            Select Case strParentPropertyName
                Case "Notice" : obj.PropertyDescriptor.ResetValue(Me.Notice)
                Case "Beam" : obj.PropertyDescriptor.ResetValue(Me.Beam)
                Case "Group" : obj.PropertyDescriptor.ResetValue(Me.Group)
                Case "Emiss" : obj.PropertyDescriptor.ResetValue(Me.Emiss)
                Case "ES" : obj.PropertyDescriptor.ResetValue(Me.ES)
                Case "" : obj.PropertyDescriptor.ResetValue(Me)
            End Select

        End Sub
        'required for events (messages)
        Public Sub AddEventHandlers()
            'set message handlers for updating variables
            AddHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        'required for events (messages)
        Public Sub RemoveEventHandlers()
            'remove message handlers for updating variables
            RemoveHandler Me.Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        'required for events (messages)
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(e As Coordination.Data.gNoticeData.MoveEventArgs)
            ' Re-raises the event with this object as sender, so listeners see the victim and not
            ' its notice record. Forwarding only works between AddEventHandlers and
            ' RemoveEventHandlers. Each extra AddEventHandlers call makes the event fire once
            ' more. Once Notice is replaced, events from the new record are not forwarded until
            ' handlers are added again.
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        ''' <summary>
        ''' Handler attached to the notice record's event. It drops the notice as sender and passes
        ''' the event arguments on unchanged.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub
    End Class

#End Region

End Class
