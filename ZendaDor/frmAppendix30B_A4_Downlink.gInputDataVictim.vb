' Holds the victim side of a downlink case as five editable sub-objects (notice, beam, group,
' emission and associated earth station), plus frequency data, an analysed frequency and a note,
' all shown in one property grid. It is built either with fixed defaults or from clones of a
' downlink result's parent chain. Grid calls are routed by the name of the changed item's parent
' property: "Notice", "Beam", "Group", "Emiss" and "ES" go to the matching sub-object, and an
' empty name means one of this object's own top-level properties. Freq keeps a numeric value, an
' optional maths expression and a display string in step. Event forwarding from Notice only works
' between AddEventHandlers and RemoveEventHandlers.
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination
Imports CommonRoutines = ZendaDor.Coordination.Data.CommonRoutines
Imports ZendaDor.Main

Partial Public Class frmAppendix30B_A4_Downlink
	Inherits frmDock
	Implements frmDockInterface

	Partial Public Class gInputDataVictim
		Implements Runtime.Serialization.ISerializable

		''' <summary>
		''' Default state is one 3400–4200 MHz band, with the analysed frequency set to 3400, the
		''' lower edge of that band. FreqData_Default is taken from FreqData before any edit, so the
		''' grid's reset and default checks have a baseline.
		''' </summary>
		Public Sub New()
			Notice = New gNoticeData(New cNoticeData)
			Beam = New gBeamData(New cBeamData)
			Group = New gGroupData(New cGroupData)
			Emiss = New gEmissionData(New cEmissionData)
			ES = New gAssociatedEarthStationData(New cAssociatedEarthStationData)
			FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
			FreqData_Default = FreqData.Clone
			Freq_Default = 3400
			Freq_Value = 3400
			Freq = Freq_Value.ToString
		End Sub

		''' <summary>
		''' Walks up the Parent chain from obj.vEmiss: one level up is the group, two is the beam
		''' and three is the notice. Each level is cloned before it is wrapped, and the grid objects
		''' are built from those clones.
		''' </summary>
		Public Sub New(obj As Appendix30B_Annex4.ResultDownlink)
			Dim cNotice = obj.vEmiss.Parent.Parent.Parent.Clone
			Dim cBeam = obj.vEmiss.Parent.Parent.Clone
			' Diagrams is set to Nothing on the cloned beam; HideFieldsNotNeeded also hides the
			' Diagrams field.
			cBeam.Diagrams = Nothing
			Dim cGroup = obj.vEmiss.Parent.Clone
			Dim cEmiss = obj.vEmiss.Clone
			Dim cES = obj.vES.Clone

			Notice = New gNoticeData(cNotice)
			Beam = New gBeamData(cBeam)
			Group = New gGroupData(cGroup)
			Emiss = New gEmissionData(cEmiss)
			ES = New gAssociatedEarthStationData(cES)

			' FreqData and FreqData_Default come from two separate Clone calls, so changing one
			' does not reassign the other.
			FreqData = cGroup.Freq.Clone
			FreqData_Default = cGroup.Freq.Clone

			' Default and current frequency both start at the assigned overlap frequency in MHz,
			' and Freq holds its text.
			Freq_Default = obj.freq.overlap.Assigned(Frequency.enumType.MHz)
			Freq_Value = obj.freq.overlap.Assigned(Frequency.enumType.MHz)
			Freq = Freq_Value.ToString
		End Sub

		''' <summary>
		''' Merges the "V"-prefixed report variables in the order Notice, Beam, Group, Emiss, ES. If
		''' a key appears twice, the first one wins: a key returned by both Notice and ES keeps
		''' Notice's value. Freq, FreqData and Note are not included.
		''' </summary>
		Public Function ReportVariables() As Dictionary(Of String, String)
			Dim output = New Dictionary(Of String, String)

			For Each kvp In Notice.ReportVariables("V")
				If Not output.ContainsKey(kvp.Key) Then output.Add(kvp.Key, kvp.Value)
			Next

			For Each kvp In Beam.ReportVariables("V")
				If Not output.ContainsKey(kvp.Key) Then output.Add(kvp.Key, kvp.Value)
			Next

			For Each kvp In Group.ReportVariables("V")
				If Not output.ContainsKey(kvp.Key) Then output.Add(kvp.Key, kvp.Value)
			Next

			For Each kvp In Emiss.ReportVariables("V")
				If Not output.ContainsKey(kvp.Key) Then output.Add(kvp.Key, kvp.Value)
			Next

			For Each kvp In ES.ReportVariables("V")
				If Not output.ContainsKey(kvp.Key) Then output.Add(kvp.Key, kvp.Value)
			Next

			Return output
		End Function

		''' <summary>
		''' Starts from the default constructor and then overwrites every field. Freq_Maths, Note
		''' and Note_Default are copied too, so the defaults that constructor sets do not survive.
		''' Both frequency sets are rebuilt from their Data with New Frequencies(..., False, 0); if
		''' the set or its Data is Nothing, the copy is Nothing.
		''' </summary>
		Public Function Clone() As gInputDataVictim
			Dim output As New gInputDataVictim
			With output
				.Notice = Notice.Clone
				.Beam = Beam.Clone
				.Group = Group.Clone
				.Emiss = Emiss.Clone
				.ES = ES.Clone
				If FreqData IsNot Nothing AndAlso FreqData.Data IsNot Nothing Then
					.FreqData = New Frequencies(FreqData.Data, False, 0)
				Else
					.FreqData = Nothing
				End If
				If FreqData_Default IsNot Nothing AndAlso FreqData_Default.Data IsNot Nothing Then
					.FreqData_Default = New Frequencies(FreqData_Default.Data, False, 0)
				Else
					.FreqData_Default = Nothing
				End If
				.Freq = Freq
				.Freq_Default = Freq_Default
				.Freq_Maths = Freq_Maths
				.Freq_Value = Freq_Value
				.Note = Note
				.Note_Default = Note_Default
			End With
			Return output
		End Function

		''' <summary>
		''' Only turns show flags off. Nothing here turns them back on, so a caller wanting those
		''' fields shown again must set the flags itself.
		''' </summary>
		Public Sub HideFieldsNotNeeded()
			Notice.showNoticeType = False
			Notice.showLongitudinalToleranceEast = False
			Notice.showLongitudinalToleranceWest = False
			Notice.showPlanID = False
			Beam.showDirection = False
			Beam.showDiagrams = False
			Beam.showIsSteerable = False
			Group.showNoise = False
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
			ES.showRefSitSE = False
		End Sub

		''' <summary>
		''' The four sub-object types differ, so at most one of Beam, Group, Emiss and ES receives
		''' the item. The others are passed Nothing, which lets them drop any earlier selection.
		''' Notice is not told about selection changes.
		''' </summary>
		Public Sub UpdateSelected(obj As GridItem)
			If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gBeamData Then
				Beam.UpdateSelected(obj)
			Else
				Beam.UpdateSelected(Nothing)
			End If
			If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gGroupData Then
				Group.UpdateSelected(obj)
			Else
				Group.UpdateSelected(Nothing)
			End If
			If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gEmissionData Then
				Emiss.UpdateSelected(obj)
			Else
				Emiss.UpdateSelected(Nothing)
			End If
			If obj IsNot Nothing AndAlso TypeOf obj.Parent.Value Is gAssociatedEarthStationData Then
				ES.UpdateSelected(obj)
			Else
				ES.UpdateSelected(Nothing)
			End If

			' While the Freq row is selected and an expression was stored, the grid shows the
			' expression text. Otherwise it shows the number. For example, if "3400+100" was
			' parsed to 3500, selecting Freq shows "3400+100" and selecting any other row shows
			' "3500".
			If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing AndAlso obj.PropertyDescriptor.Name = "Freq" AndAlso Freq_Maths <> "" Then
				Freq = Freq_Maths
			Else
				Freq = Freq_Value.ToString
			End If
		End Sub

		''' <summary>
		''' An empty entry clears both Freq_Maths and Freq_Value, so Freq_Value has no value and its
		''' ToString is "". An expression is evaluated by MathsParse and narrowed to Single. Plain
		''' text goes through Single.TryParse, which uses the current culture. On failure a message
		''' is shown and False is returned with the stored value left unchanged, and ValidateUpdate
		''' then puts the old Freq back.
		''' </summary>
		Private Function ValidateUpdateFreq(objValue As Object) As Boolean
			If objValue Is Nothing OrElse objValue.ToString = "" Then
				Freq_Maths = ""
				Freq_Value = Nothing
			Else
				Dim value As String = objValue.ToString
				If CommonRoutines.IsMathsExpression(value) Then
					Dim result As Double? = CommonRoutines.MathsParse(value)
					If result.HasValue Then
						Freq_Maths = value
						Freq_Value = CSng(result.Value)
					Else
						MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Frequency.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				Else
					Dim parsed As Single
					If Single.TryParse(value, parsed) Then
						Freq_Maths = ""
						Freq_Value = parsed
					Else
						MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				End If
			End If
			Return True
		End Function

		Private _Note As String
		<System.ComponentModel.Category("Victim Data"),
		 System.ComponentModel.DisplayName("Note"),
		 System.ComponentModel.Description("Note - provides a place to create notes associated with this data."),
		 System.ComponentModel.Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor)),
		 System.ComponentModel.TypeConverter(GetType(gInputDataVictim.NoteConverter))>
		Public Property Note As String
			Get
				Return _Note
			End Get
			Set(value As String)
				_Note = value
			End Set
		End Property
		''' <summary>
		''' The grid finds ShouldSerializeNote and ResetNote by name through the property
		''' descriptor. ShouldSerializeValue(Me) and ResetValue(Me) below reach them for the
		''' top-level Note row.
		''' </summary>
		Private Function ShouldSerializeNote() As Boolean
			Return Note = Note_Default
		End Function
		Private Sub ResetNote()
			Note = Note_Default
		End Sub
		''' <summary>
		''' Any note text is accepted.
		''' </summary>
		Private Function ValidateUpdateNote(objValue As Object) As Boolean
			Return True
		End Function

		''' <summary>
		''' Routes by parent property name. For a sub-object, that object validates the change
		''' itself; if the parent value is not the expected type, output stays False with no
		''' message. Unknown names show an error that offers a support request.
		''' </summary>
		Public Function ValidateUpdate(obj As PropertyValueChangedEventArgs) As Boolean
			Dim propertyName As String = obj.ChangedItem.PropertyDescriptor.Name
			Dim parentName As String = ""
			If obj.ChangedItem.Parent IsNot Nothing AndAlso obj.ChangedItem.Parent.PropertyDescriptor IsNot Nothing Then
				parentName = obj.ChangedItem.Parent.PropertyDescriptor.Name
			End If
			Dim value As Object = obj.ChangedItem.Value
			Dim output As Boolean = False
			Select Case parentName
				Case "Notice"
					If TypeOf obj.ChangedItem.Parent.Value Is gNoticeData Then
						output = DirectCast(obj.ChangedItem.Parent.Value, gNoticeData).ValidateUpdate(obj)
					End If
				Case "Beam"
					If TypeOf obj.ChangedItem.Parent.Value Is gBeamData Then
						output = DirectCast(obj.ChangedItem.Parent.Value, gBeamData).ValidateUpdate(obj)
					End If
				Case "Group"
					If TypeOf obj.ChangedItem.Parent.Value Is gGroupData Then
						output = DirectCast(obj.ChangedItem.Parent.Value, gGroupData).ValidateUpdate(obj)
					End If
				Case "Emiss"
					If TypeOf obj.ChangedItem.Parent.Value Is gEmissionData Then
						output = DirectCast(obj.ChangedItem.Parent.Value, gEmissionData).ValidateUpdate(obj)
					End If
				Case "ES"
					If TypeOf obj.ChangedItem.Parent.Value Is gAssociatedEarthStationData Then
						output = DirectCast(obj.ChangedItem.Parent.Value, gAssociatedEarthStationData).ValidateUpdate(obj)
					End If
				Case ""
					Select Case propertyName
						Case "FreqData"
							output = ValidateUpdateFreqData(value)
						Case "Freq"
							output = ValidateUpdateFreq(value)
						Case "Note"
							output = ValidateUpdateNote(value)
						Case Else
							If MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
								ContactSupport("ZendaDor Support Request", $"Error Message: frmAppendix30B_A4_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '{obj.ChangedItem.PropertyDescriptor.Name}'")
							End If
							output = False
					End Select
					' Rollback to obj.OldValue happens here only for this object's own properties.
					' Sub-object branches leave restoring to the sub-object.
					If output = False Then obj.ChangedItem.PropertyDescriptor.SetValue(Me, obj.OldValue)
				Case Else
					If MessageBox(Nothing, "frmAppendix30B_A4_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue", "Unknown Value", frmMessage.enumMessage.typError, "You have attempted to change a value which is not supported. Please contact support to help you solve this issue.", frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
						ContactSupport("ZendaDor Support Request", $"Error Message: frmAppendix30B_A4_Downlink.gInputDataVictim.ValidateUpdate.UnknownValue. Examined Value: '{obj.ChangedItem.PropertyDescriptor.Name}'")
					End If
					output = False
			End Select

			Return output
		End Function

		''' <summary>
		''' Returns True only for Notice.OrbitalPosition, Beam.Gain, Emiss PSDoverBW/PSDoverNBW, ES
		''' Gain/Noise/CoAntenna and the top-level Freq. Every other item returns False, including
		''' all Group items, FreqData and Note.
		''' </summary>
		Public Function RequiresUpdate(obj As GridItem) As Boolean
			Dim propertyName As String = obj.PropertyDescriptor.Name
			Dim parentName As String = ""
			If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
				parentName = obj.Parent.PropertyDescriptor.Name
			End If
			Select Case parentName
				Case "Notice"
					Select Case propertyName
						Case "OrbitalPosition"
							Return True
					End Select
				Case "Beam"
					Select Case propertyName
						Case "Gain"
							Return True
					End Select
				Case "Emiss"
					Select Case propertyName
						Case "PSDoverBW", "PSDoverNBW"
							Return True
					End Select
				Case "ES"
					Select Case propertyName
						Case "Gain", "Noise", "CoAntenna"
							Return True
					End Select
				Case ""
					Select Case propertyName
						Case "Freq"
							Return True
					End Select
			End Select

			Return False
		End Function

		''' <summary>
		''' Builds "&lt;preFix&gt; Victim &lt;display name&gt;", and "" means no label. For example,
		''' preFix "Change" on Beam Gain gives "Change Victim " followed by
		''' gBeamData.PropertyName("Gain"). Notice.OrbitalPosition deliberately yields "". The
		''' top-level Freq label is "Change Analysed Frequency", without "Victim".
		''' </summary>
		Public Function UndoLabel(obj As GridItem, preFix As String) As String
			Dim propertyName As String = obj.PropertyDescriptor.Name
			Dim parentName As String = ""
			If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then
				parentName = obj.Parent.PropertyDescriptor.Name
			End If
			Select Case parentName
				Case "Notice"
					If propertyName = "OrbitalPosition" OrElse TypeOf obj.Parent.Value IsNot gNoticeData Then
						Return ""
					Else
						Return preFix & " Victim " & DirectCast(obj.Parent.Value, gNoticeData).PropertyName(propertyName)
					End If
				Case "Beam"
					If TypeOf obj.Parent.Value IsNot gBeamData Then
						Return ""
					Else
						Return preFix & " Victim " & DirectCast(obj.Parent.Value, gBeamData).PropertyName(propertyName)
					End If
				Case "Group"
					If TypeOf obj.Parent.Value IsNot gGroupData Then
						Return ""
					Else
						Return preFix & " Victim " & DirectCast(obj.Parent.Value, gGroupData).PropertyName(propertyName)
					End If
				Case "Emiss"
					If TypeOf obj.Parent.Value IsNot gEmissionData Then
						Return ""
					Else
						Return preFix & " Victim " & DirectCast(obj.Parent.Value, gEmissionData).PropertyName(propertyName)
					End If
				Case "ES"
					If TypeOf obj.Parent.Value IsNot gAssociatedEarthStationData Then
						Return ""
					Else
						Return preFix & " Victim " & DirectCast(obj.Parent.Value, gAssociatedEarthStationData).PropertyName(propertyName)
					End If
				Case ""
					Select Case propertyName
						Case "FreqData"
							Return preFix & " Victim Frequency Data"
						Case "Freq"
							Return preFix & " Analysed Frequency"
						Case "Note"
							Return preFix & " Victim Note"
						Case Else
							Return ""
					End Select
			End Select

			Return ""
		End Function

		''' <summary>
		''' Asks the property descriptor, using the matching sub-object as the component. It returns
		''' True when the item or its descriptor is Nothing, or when the parent name is not one of
		''' the known cases.
		''' </summary>
		Public Function ShouldSerializeValue(obj As GridItem) As Boolean
			If obj IsNot Nothing AndAlso obj.PropertyDescriptor IsNot Nothing Then
				Select Case If(obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing, obj.Parent.PropertyDescriptor.Name, "")
					Case "Notice"
						Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
					Case "Beam"
						Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
					Case "Group"
						Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
					Case "Emiss"
						Return obj.PropertyDescriptor.ShouldSerializeValue(Emiss)
					Case "ES"
						Return obj.PropertyDescriptor.ShouldSerializeValue(ES)

					Case ""
						Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
				End Select
			End If

			Return True
		End Function

		''' <summary>
		''' Returns the default as display text: FreqData through FrequencyConverter, Freq as the
		''' default number's ToString, and Note through NoteConverter. Anything unrecognised gives
		''' "".
		''' </summary>
		Public Function ResetValueString(obj As GridItem) As String
			Dim propertyName As String = obj.PropertyDescriptor.Name
			Select Case If(obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing, obj.Parent.PropertyDescriptor.Name, "")
				Case "Notice"
					Return Notice.ResetValueString(obj)
				Case "Beam"
					Return Beam.ResetValueString(obj)
				Case "Group"
					Return Group.ResetValueString(obj)
				Case "Emiss"
					Return Emiss.ResetValueString(obj)
				Case "ES"
					Return ES.ResetValueString(obj)
				Case ""
					Select Case propertyName
						Case "FreqData"
							Return (New FrequencyConverter).ConvertToString(FreqData_Default)
						Case "Freq"
							Return Freq_Default.ToString
						Case "Note"
							Return (New NoteConverter).ConvertToString(Note_Default)
					End Select
			End Select

			Return ""
		End Function

		''' <summary>
		''' The descriptor's reset ends in the matching sub-object's or this object's own Reset
		''' method. An unknown parent name does nothing.
		''' </summary>
		Public Sub ResetValue(obj As GridItem)
			Select Case If(obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing, obj.Parent.PropertyDescriptor.Name, "")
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
		''' Re-raises Notice's MoveOrbitalPositionRoutine as this object's event with Me as sender.
		''' Calling it twice without a removal makes the event fire twice. Clone and deserialization
		''' give a new Notice, so handlers must be added to that new instance.
		''' </summary>
		Public Sub AddEventHandlers()
			AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
		End Sub

		Public Sub RemoveEventHandlers()
			RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
		End Sub

		Protected Overridable Sub OnMoveOrbitalPositionRoutine(e As gNoticeData.MoveEventArgs)
			RaiseEvent MoveOrbitalPositionRoutine(Me, e)
		End Sub

		Private Sub MoveOrbitalPositionRoutineLocal(sender As Object, e As gNoticeData.MoveEventArgs)
			OnMoveOrbitalPositionRoutine(e)
		End Sub

		''' <summary>
		''' Keys "1"–"8d" must match those written when serializing. Freq is rebuilt from Freq_Value
		''' rather than stored, so a saved expression in Freq_Maths shows up only once
		''' UpdateSelected selects the Freq row.
		''' </summary>
		Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
			Notice = CType(info.GetValue("1", GetType(gNoticeData)), gNoticeData)
			Beam = CType(info.GetValue("2", GetType(gBeamData)), gBeamData)
			Group = CType(info.GetValue("3", GetType(gGroupData)), gGroupData)
			Emiss = CType(info.GetValue("4", GetType(gEmissionData)), gEmissionData)
			ES = CType(info.GetValue("5", GetType(gAssociatedEarthStationData)), gAssociatedEarthStationData)
			FreqData = CType(info.GetValue("6", GetType(Frequencies)), Frequencies)
			FreqData_Default = CType(info.GetValue("6d", GetType(Frequencies)), Frequencies)
			Freq_Value = CType(info.GetValue("7", GetType(Nullable(Of Single))), Nullable(Of Single))
			Freq_Default = CType(info.GetValue("7d", GetType(Nullable(Of Single))), Nullable(Of Single))
			Freq_Maths = DirectCast(info.GetValue("7m", GetType(String)), String)
			Freq = Freq_Value.ToString
			Note = DirectCast(info.GetValue("8", GetType(String)), String)
			Note_Default = DirectCast(info.GetValue("8d", GetType(String)), String)
		End Sub
	End Class

End Class
