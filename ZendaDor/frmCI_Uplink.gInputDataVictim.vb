Imports System.ComponentModel

Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataVictim
        Implements System.Runtime.Serialization.ISerializable

        ' FREQUENCY DATA

        ' FREQUENCY

        ' OVERLAP BANDWIDTH

        ' ADDITIONAL ISOLATION

        ' BANDWIDTH ADJUSTMENT FACTOR

        ' REQUIRED C/I
        ''' <summary>
        ''' Accepts blank input, a numeric value or a maths expression. On success it stores the
        ''' result and returns True. On failure it shows a message and returns False, leaving the
        ''' stored values unchanged.
        ''' </summary>
        Private Function ValidateUpdateRequiredCI(objValue As Object) As Boolean
            ' ensure that we have a value entered
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                ' Blank input is accepted and clears both fields. The value becomes Nothing, not
                ' zero, and the method returns True.
                RequiredCI_Maths = ""
                RequiredCI_Value = Nothing

                ' no other checks
            Else
                ' ensure that a number was entered OR a maths expression was contained within the string
                Dim strText As String = objValue.ToString
                ' The expression test runs before the numeric parse, so the parser decides any
                ' text it accepts as an expression, even text that looks numeric.
                If Coordination.Data.CommonRoutines.IsMathsExpression(strText) Then
                    ' the string contains a maths expression - parse it
                    Dim dblValue As Double? = Coordination.Data.CommonRoutines.MathsParse(strText)

                    ' check that the string could be parsed
                    If dblValue.HasValue Then
                        ' The expression text is kept alongside the result so UpdateSelected can
                        ' show it again when the field is reselected. A plain number instead
                        ' clears _Maths to "".
                        RequiredCI_Maths = strText
                        ' The parsed Double is stored in a Single?, so digits beyond Single
                        ' precision are dropped.
                        RequiredCI_Value = dblValue
                    Else
                        ' unable to parse the maths
                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateRequiredCI.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Required C/I.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        ' Returning False makes ValidateUpdate put the old grid value back. _Maths
                        ' and _Value are not touched on this path.
                        Return False
                    End If
                Else
                    ' the string contains a pure numerical value
                    Dim sngValue As Single
                    ' Single.TryParse uses the current culture, so the decimal separator follows
                    ' the user's regional settings.
                    If Single.TryParse(strText, sngValue) Then
                        ' is a numerical value
                        RequiredCI_Maths = ""
                        RequiredCI_Value = sngValue
                    Else
                        ' is not a numerical value
                        Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdateRequiredCI.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Required C/I must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        Return False
                    End If
                End If
            End If

            Return True
        End Function




        ' NOTE
        <Category("Victim Data")>
        <DisplayName("Note")>
        <Description("Note - provides a place to create notes associated with this data.")>
        <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(NoteConverter))>
        Public Property Note() As String
            Get
                Return Me._Note
            End Get
            Set(ByVal value As String)
                Me._Note = value
            End Set
        End Property
        Private _Note As String
        Private Function ShouldSerializeNote() As Boolean
            Return (Me.Note = Note_Default)
        End Function
        Private Sub ResetNote()
            ' The grid finds ShouldSerializeNote and ResetNote by name through reflection, so
            ' these method names must match the property name.
            Me.Note = Note_Default
        End Sub
        Private Function ValidateUpdateNote(objValue As Object) As Boolean
            ' do nothing
            Return True
        End Function

        ' CONSTRUCTORS
        Public Sub New()
            ' Every sub-object is created here, so ReportVariables, HideFieldsNotNeeded and Clone
            ' can dereference them on a default instance.
            Me.Notice = New ZendaDor.Coordination.Data.gNoticeData(New ZendaDor.Coordination.Data.cNoticeData)
            Me.Beam = New ZendaDor.Coordination.Data.gBeamData(New ZendaDor.Coordination.Data.cBeamData)
            Me.Group = New ZendaDor.Coordination.Data.gGroupData(New ZendaDor.Coordination.Data.cGroupData)
            Me.Emiss = New ZendaDor.Coordination.Data.gEmissionData(New ZendaDor.Coordination.Data.cEmissionData)
            Me.ES = New ZendaDor.Coordination.Data.gAssociatedEarthStationData(New ZendaDor.Coordination.Data.cAssociatedEarthStationData)

            ' by default, populate an entry in the list of frequency data to be used (3400-4200MHz)
            Me.FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
            ' The default is captured once here, and Clone copies it along with the current
            ' frequency data.
            Me.FreqData_Default = Me.FreqData.Clone

            ' 3400 MHz is the lower edge of the default 3400-4200 MHz entry above.
            Me.Freq_Default = 3400
            Me.Freq_Value = 3400
            ' The grid edits the string property. The numeric value is only set from it through
            ' the validators.
            Me.Freq = Me.Freq_Value.ToString
            ' In kHz, this matches the default band width: 4200 - 3400 = 800 MHz = 800000 kHz.
            Me.OverlapBW_Default = 800000.0#
            Me.OverlapBW_Value = 800000.0#
            Me.OverlapBW = Me.OverlapBW_Value.ToString
        End Sub

        Public Sub New(obj As ZendaDor.Coordination.CI.ResultUplink)
            ' By the declared types, the three levels above the emission are the notice, the beam
            ' and the group.
            Dim nd As ZendaDor.Coordination.Data.cNoticeData = obj.vEmiss.Parent.Parent.Parent.Clone
            Dim bd As ZendaDor.Coordination.Data.cBeamData = obj.vEmiss.Parent.Parent.Clone
            ' Only this copy loses its diagrams. The beam held by the result object is not changed
            ' by this line.
            bd.Diagrams = Nothing ' do not require the victim beam's diagrams, so clear them in this copy...
            Dim gd As ZendaDor.Coordination.Data.cGroupData = obj.vEmiss.Parent.Clone
            Dim ed As ZendaDor.Coordination.Data.cEmissionData = obj.vEmiss.Clone
            Dim ed2 As ZendaDor.Coordination.Data.cAssociatedEarthStationData = obj.vES.Clone

            Me.Notice = New ZendaDor.Coordination.Data.gNoticeData(nd)
            Me.Beam = New ZendaDor.Coordination.Data.gBeamData(bd)
            Me.Group = New ZendaDor.Coordination.Data.gGroupData(gd)
            Me.Emiss = New ZendaDor.Coordination.Data.gEmissionData(ed)
            Me.ES = New ZendaDor.Coordination.Data.gAssociatedEarthStationData(ed2)

            ' add default data
            Me.FreqData = gd.Freq.Clone
            ' Two separate Clone calls are used, so FreqData and its default are not assigned the
            ' same reference.
            Me.FreqData_Default = gd.Freq.Clone

            ' update the output parameters
            Me.Freq_Default = obj.freq.overlap(Frequency.enumType.MHz)
            Me.Freq_Value = obj.freq.overlap(Frequency.enumType.MHz)
            Me.Freq = Me.Freq_Value.ToString
            ' The bandwidth is stored in kHz, while the frequency is stored in MHz.
            Me.OverlapBW_Default = obj.freq.overlap.Bandwidth(Frequency.enumType.kHz)
            Me.OverlapBW_Value = obj.freq.overlap.Bandwidth(Frequency.enumType.kHz)
            ' AdditionalIsolation, BWAdjustmentFactor and RequiredCI are left as Nothing, so their
            ' fields start blank.
            Me.OverlapBW = Me.OverlapBW_Value.ToString

            ' do not update AdditionalIsolation as we don't have a default value from the ZendaDor Engine
            ' do not update BWAdjustmentFactor as we don't have a default value from the ZendaDor Engine
            ' do not update RequiredCI as we don't have a default value from the ZendaDor Engine
        End Sub


        ' PROCEDURES
        Public Sub HideFieldsNotNeeded()
            '' NOTE - hide these following sections as the ZendaDor Algorithm doesn't use this data
            Me.Notice.showNoticeType = False
            Me.Beam.showDirection = False
            Me.Beam.showDiagrams = False
            Me.Beam.showIsSteerable = False
            Me.Group.showSANumber = False
            Me.Emiss.showPSDoverBW = False
            Me.Emiss.showPSDoverNBW = False
            Me.ES.showNoise = False
            Me.ES.showESType = False
            Me.ES.showLocation = False
            Me.ES.showRefSitSE = False
        End Sub

        ''' <summary>
        ''' Keys are added first-come: Notice, Beam, Group, Emiss, then ES. If two sub-objects
        ''' return the same key, the earlier one's value is kept and the later one is dropped
        ''' without notice.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim dictVariables As New Dictionary(Of String, String)

            ' collect the report variables of each sub object, prefixed for the victim
            For Each kvpNotice As KeyValuePair(Of String, String) In Me.Notice.ReportVariables("V")
                If Not dictVariables.ContainsKey(kvpNotice.Key) Then dictVariables.Add(kvpNotice.Key, kvpNotice.Value)
            Next
            For Each kvpBeam As KeyValuePair(Of String, String) In Me.Beam.ReportVariables("V")
                If Not dictVariables.ContainsKey(kvpBeam.Key) Then dictVariables.Add(kvpBeam.Key, kvpBeam.Value)
            Next
            For Each kvpGroup As KeyValuePair(Of String, String) In Me.Group.ReportVariables("V")
                If Not dictVariables.ContainsKey(kvpGroup.Key) Then dictVariables.Add(kvpGroup.Key, kvpGroup.Value)
            Next
            For Each kvpEmiss As KeyValuePair(Of String, String) In Me.Emiss.ReportVariables("V")
                If Not dictVariables.ContainsKey(kvpEmiss.Key) Then dictVariables.Add(kvpEmiss.Key, kvpEmiss.Value)
            Next
            For Each kvpES As KeyValuePair(Of String, String) In Me.ES.ReportVariables("V")
                If Not dictVariables.ContainsKey(kvpES.Key) Then dictVariables.Add(kvpES.Key, kvpES.Value)
            Next

            Return dictVariables
        End Function

        Public Function Clone() As gInputDataVictim
            ' New() first builds default sub-objects and a 3400-4200 MHz FreqData. The lines below
            ' then overwrite all of them, so none of those defaults reach the copy.
            Dim nClone As New gInputDataVictim
            With nClone
                ' INPUT DATA
                .Notice = Me.Notice.Clone
                .Beam = Me.Beam.Clone
                .Group = Me.Group.Clone
                .Emiss = Me.Emiss.Clone
                .ES = Me.ES.Clone
                ' If FreqData has no Data list, the copy gets Nothing rather than an empty
                ' Frequencies. The same holds for the default below.
                If Me.FreqData IsNot Nothing AndAlso Me.FreqData.Data IsNot Nothing Then
                    .FreqData = New Frequencies(Me.FreqData.Data, False, 0)
                Else
                    .FreqData = Nothing
                End If
                If Me.FreqData_Default IsNot Nothing AndAlso Me.FreqData_Default.Data IsNot Nothing Then
                    .FreqData_Default = New Frequencies(Me.FreqData_Default.Data, False, 0)
                Else
                    .FreqData_Default = Nothing
                End If
                .Freq = Me.Freq
                .Freq_Default = Me.Freq_Default
                .Freq_Maths = Me.Freq_Maths
                .Freq_Value = Me.Freq_Value
                .OverlapBW = Me.OverlapBW
                .OverlapBW_Default = Me.OverlapBW_Default
                .OverlapBW_Maths = Me.OverlapBW_Maths
                .OverlapBW_Value = Me.OverlapBW_Value
                .AdditionalIsolation = Me.AdditionalIsolation
                .AdditionalIsolation_Default = Me.AdditionalIsolation_Default
                .AdditionalIsolation_Maths = Me.AdditionalIsolation_Maths
                .AdditionalIsolation_Value = Me.AdditionalIsolation_Value
                .BWAdjustmentFactor = Me.BWAdjustmentFactor
                .BWAdjustmentFactor_Default = Me.BWAdjustmentFactor_Default
                .BWAdjustmentFactor_Maths = Me.BWAdjustmentFactor_Maths
                .BWAdjustmentFactor_Value = Me.BWAdjustmentFactor_Value
                .RequiredCI = Me.RequiredCI
                .RequiredCI_Default = Me.RequiredCI_Default
                .RequiredCI_Maths = Me.RequiredCI_Maths
                .RequiredCI_Value = Me.RequiredCI_Value

                .Note = Me.Note
                .Note_Default = Me.Note_Default
            End With
            Return nClone
        End Function

        ' if an object has been selected and then changed, this routine is called during the ValidateUpdate command to ensure that the value entered for the defined object is allowed
        Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
            ' get the name of the property that was changed and the fully qualified name (so we know if the property belongs to a subobject)
            Dim strName As String = obj.ChangedItem.PropertyDescriptor.Name ' the name of the variable that is to be examined
            ' An empty parent name means the changed item is a top-level property of this object
            ' rather than a field of a sub-object.
            Dim strFullyQualifiedName As String = "" ' the fully qualified name
            If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
                strFullyQualifiedName = obj.ChangedItem.Parent.PropertyDescriptor.Name ' the object that has been changed...
            End If
            Dim objValue As Object = obj.ChangedItem.Value
            Dim blnValid As Boolean = False

            ' process the new value which has been entered depending on the object name
            Select Case strFullyQualifiedName
                Case "Notice"
                    ' The TypeOf check leaves blnValid False if the parent value is not the
                    ' expected type.
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gNoticeData Then blnValid = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gNoticeData).ValidateUpdate(obj)
                Case "Beam"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gBeamData Then blnValid = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gBeamData).ValidateUpdate(obj)
                Case "Group"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gGroupData Then blnValid = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gGroupData).ValidateUpdate(obj)
                Case "Emiss"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gEmissionData Then blnValid = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gEmissionData).ValidateUpdate(obj)
                Case "ES"
                    If TypeOf obj.ChangedItem.Parent.Value Is Coordination.Data.gAssociatedEarthStationData Then blnValid = DirectCast(obj.ChangedItem.Parent.Value, Coordination.Data.gAssociatedEarthStationData).ValidateUpdate(obj)
                Case ""
                    ' this variable value has been directly modifed, so update the input data
                    Select Case strName
                        Case "FreqData" : blnValid = ValidateUpdateFreqData(objValue)
                        Case "Freq" : blnValid = ValidateUpdateFreq(objValue)
                        Case "OverlapBW" : blnValid = ValidateUpdateOverlapBW(objValue)
                        Case "AdditionalIsolation" : blnValid = ValidateUpdateAdditionalIsolation(objValue)
                        Case "BWAdjustmentFactor" : blnValid = ValidateUpdateBWAdjustmentFactor(objValue)
                        Case "RequiredCI" : blnValid = ValidateUpdateRequiredCI(objValue)

                        ' Any text is accepted for a note, including an empty one.
                        Case "Note" : blnValid = ValidateUpdateNote(objValue)

                        Case Else
                            ' Button2 is "Contact Support". The support message includes the
                            ' property name, so the unsupported field can be identified.
                            If Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                                ' the user has requested email assistance with this message, so open an email...

                                Dim strSubject As String = "ZendaDor Support Request"
                                Dim strBody As String = "Error Message: frmCIUplink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                                Main.ContactSupport(strSubject, strBody)
                            End If
                            blnValid = False
                    End Select

                    ' if the data entered is invalid, revert it back to the previous data
                    If Not blnValid Then obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
                Case Else
                    If Main.MessageBox(Nothing, "frmCIUplink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                        ' the user has requested email assistance with this message, so open an email...

                        Dim strSubject As String = "ZendaDor Support Request"
                        Dim strBody As String = "Error Message: frmCIUplink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '" & obj.ChangedItem.PropertyDescriptor.Name & "'"
                        Main.ContactSupport(strSubject, strBody)
                    End If
                    blnValid = False
            End Select

            ' The result is False for any property name or parent name not listed above.
            Return blnValid
        End Function

        ' called with a GridItem parent associated gNoticeData type
        Public Sub UpdateSelected(obj As GridItem)
            ' handle sub objects
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gBeamData Then Me.Beam.UpdateSelected(obj) Else Me.Beam.UpdateSelected(Nothing)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gGroupData Then Me.Group.UpdateSelected(obj) Else Me.Group.UpdateSelected(Nothing)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gEmissionData Then Me.Emiss.UpdateSelected(obj) Else Me.Emiss.UpdateSelected(Nothing)
            If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is Coordination.Data.gAssociatedEarthStationData Then Me.ES.UpdateSelected(obj) Else Me.ES.UpdateSelected(Nothing)

            ' handle local objects
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Freq" AndAlso Me.Freq_Maths <> "" Then
                ' maths expression entered - display it
                Me.Freq = Me.Freq_Maths
            Else
                Me.Freq = Me.Freq_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "OverlapBW" AndAlso Me.OverlapBW_Maths <> "" Then
                ' maths expression entered - display it
                Me.OverlapBW = Me.OverlapBW_Maths
            Else
                Me.OverlapBW = Me.OverlapBW_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "AdditionalIsolation" AndAlso Me.AdditionalIsolation_Maths <> "" Then
                ' maths expression entered - display it
                Me.AdditionalIsolation = Me.AdditionalIsolation_Maths
            Else
                Me.AdditionalIsolation = Me.AdditionalIsolation_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "BWAdjustmentFactor" AndAlso Me.BWAdjustmentFactor_Maths <> "" Then
                ' maths expression entered - display it
                Me.BWAdjustmentFactor = Me.BWAdjustmentFactor_Maths
            Else
                Me.BWAdjustmentFactor = Me.BWAdjustmentFactor_Value.ToString
            End If
            If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "RequiredCI" AndAlso Me.RequiredCI_Maths <> "" Then
                ' maths expression entered - display it
                Me.RequiredCI = Me.RequiredCI_Maths
            Else
                Me.RequiredCI = Me.RequiredCI_Value.ToString
            End If
        End Sub

        ' determines whether or not to re-display this object in the properties window whenever the parent is updated - used for boolean flags, expandable objects, enums and any fields which dynamically modify themselves based on the item selected
        Public Function RequiresUpdate(obj As GridItem) As Boolean
            ' get the name of the property that was changed and the fully qualified name (so we know if the property belongs to a subobject)
            Dim strName As String = obj.PropertyDescriptor.Name ' the name of the variable that is to be examined
            Dim strFullyQualifiedName As String = "" ' the fully qualified name
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then strFullyQualifiedName = obj.Parent.PropertyDescriptor.Name

            ' process the new value which has been entered depending on the object name
            Select Case strFullyQualifiedName
                Case "Notice"
                    Select Case strName
                        Case "OrbitalPosition", "LongitudinalToleranceEast", "LongitudinalToleranceWest"
                            Return True
                        Case Else
                            Return False
                    End Select

                Case "Beam"
                    Select Case strName
                        Case "Gain"
                            Return True
                        Case Else
                            Return False
                    End Select

                Case "Group"
                    Select Case strName
                        Case "Noise"
                            Return True
                        Case "RegulatoryDateReceipt"
                            Return True
                        Case Else
                            Return False
                    End Select

                Case "Emiss"
                    Select Case strName
                        Case "MaxPower", "MinPower"
                            Return True
                        Case "MaxPSD", "MinPSD"
                            Return True
                        Case "CN"
                            Return True
                        Case "NecessaryBW"
                            Return True
                        Case "EmissionType"
                            Return True
                        Case Else
                            Return False
                    End Select

                Case "ES"
                    Select Case strName
                        Case "CoAntenna"
                            Return True
                        Case Else
                            Return False
                    End Select

                Case ""
                    Select Case strName
                        Case "Freq"
                            Return True
                        Case "OverlapBW"
                            Return True
                        Case "AdditionalIsolation"
                            Return True
                        Case "BWAdjustmentFactor"
                            Return True
                        Case "RequiredCI"
                            Return True
                        Case Else
                            Return False
                    End Select

                Case Else
                    Return False
            End Select
        End Function

    End Class
End Class
