' Holds the input data for a downlink C/I form. InputDataHolder gathers the parts of one analysis.
' It can rebuild the interferer's notice, beam, group and emission hierarchy, copy itself part by
' part, and dispose some of those parts. gInputDataVictim is a serializable property-grid object.
' It wraps the victim's network, beam, group, emission and earth station data, and it keeps
' analysis values that are typed as text. Each of those values keeps its text, a parsed value, an
' optional expression and a default; its ValidateUpdate routine fills the parsed value and its
' Reset routine restores the default. Its two constructors seed the object either from fixed
' defaults or from a ResultDownlink.
Imports ZendaDor.Coordination
Imports CommonRoutines = ZendaDor.Coordination.Data.CommonRoutines
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.CI
Imports ZendaDor.BeamDataObjects
Imports System.Windows.Forms
Imports System.ComponentModel
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class frmCI_Downlink
	Inherits frmDock
	Implements frmDockInterface

	Partial Public Class InputDataHolder : Implements IDisposable, ICloneable
		'----------------------
		'Input Data
		'---------------------

		'----------------------
		'Calculation Data

		'AssumptionUseESInterpolation => Use the ES Interpolation at the Victim location
		'----------------------------------

		Public Sub ToIData(ByRef iNotice As cNoticeData, ByRef iBeam As cBeamData, ByRef iGroup As cGroupData, ByRef iEmiss As cEmissionData)
			' Each wrapper in iData is converted to its core data object. The ByRef parameters are
			' overwritten, so whatever objects the caller passed in are replaced rather than
			' filled.
			iNotice = iData.Notice.ToNoticeData
			iBeam = iData.Beam.ToBeamData
			iGroup = iData.Group.ToGroupData
			iEmiss = iData.Emiss.ToEmissionData

			' Nests the objects as a notice holding a beam, which holds a group, which holds an
			' emission. Callers get back one connected hierarchy, not four loose objects.
			iNotice.AddBeam(iBeam)
			iBeam.AddGroup(iGroup)
			iGroup.AddEmission(iEmiss)

			' The group's frequency range is taken from iData.FreqData rather than from the group
			' conversion, and it replaces whatever that conversion set.
			iGroup.Freq = iData.FreqData.Clone
		End Sub

		''' <summary>
		''' Builds a new holder and copies each part through that part's own Clone. Parts that are
		''' Nothing stay Nothing in the copy, and AssumptionUseESInterpolation is assigned directly
		''' without cloning.
		''' </summary>
		Public Function Clone() As InputDataHolder
			Dim Ret As InputDataHolder = New InputDataHolder
			With Ret
				If vData IsNot Nothing Then .vData = vData.Clone
				If vSA IsNot Nothing Then .vSA = vSA.Clone
				If vTP IsNot Nothing Then .vTP = vTP.Clone
				If vCO IsNot Nothing Then .vCO = vCO.Clone
				If vES IsNot Nothing Then .vES = vES.Clone
				If iData IsNot Nothing Then .iData = iData.Clone
				If iCO IsNot Nothing Then .iCO = iCO.Clone
				If assData IsNot Nothing Then .assData = assData.Clone
				If objConstraints IsNot Nothing Then .objConstraints = objConstraints.Clone
				.AssumptionUseESInterpolation = AssumptionUseESInterpolation
			End With

			Return Ret
		End Function

		''' <summary>
		''' The ICloneable entry point delegates to the typed Clone, so both paths produce the same
		''' kind of copy.
		''' </summary>
		Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
			Return Clone()
		End Function

		'IDisposable

		' IDisposable
		Protected Overridable Sub Dispose(disposing As Boolean)
			' Only vSA, vTP, vCO, vES and iCO are disposed, and only when disposing is True. With
			' False, nothing is released, but the holder is still marked as disposed.
			If Not Me.disposedValue Then
				If disposing Then
					If vSA IsNot Nothing Then vSA.Dispose()
					If vTP IsNot Nothing Then vTP.Dispose()
					If vCO IsNot Nothing Then vCO.Dispose()
					If vES IsNot Nothing Then vES.Dispose()
					If iCO IsNot Nothing Then iCO.Dispose()
				End If
			End If
			Me.disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
			Dispose(True)
			' Finalization is suppressed because cleanup has already run through Dispose(True).
			GC.SuppressFinalize(Me)
		End Sub

	End Class

	<Serializable()>
	Partial Public Class gInputDataVictim : Implements Runtime.Serialization.ISerializable
		''' <summary>
		''' Marked NonSerialized so that handlers attached to this event are not written out along
		''' with the object's data.
		''' </summary>
		<NonSerialized()>
		Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

		'########################
		'########################
		Private _Notice As gNoticeData
		''' <summary>
		''' The expandable converter makes the grid show the wrapper's own properties as a child
		''' node. Both constructors assign Notice, Beam, Group, Emiss and ES, so these start out
		''' non-null.
		''' </summary>
		<CategoryAttribute("Victim Data"), DisplayName("Network Parameters"), DescriptionAttribute("Victim Network Parameters.")> _
		<TypeConverter(GetType(modExpandableObjectConverter))> _
		Public Property Notice() As gNoticeData
			Get
				Return _Notice
			End Get
			Set(ByVal Value As gNoticeData)
				_Notice = Value
			End Set
		End Property

		Private _Beam As gBeamData
		<CategoryAttribute("Victim Data"), DisplayName("Beam Parameters"), DescriptionAttribute("Victim Beam Parameters.")> _
		<TypeConverter(GetType(modExpandableObjectConverter))> _
		Public Property Beam() As gBeamData
			Get
				Return _Beam
			End Get
			Set(ByVal Value As gBeamData)
				_Beam = Value
			End Set
		End Property

		Private _Group As gGroupData
		<CategoryAttribute("Victim Data"), DisplayName("Group Parameters"), DescriptionAttribute("Group Parameters.")> _
		<TypeConverter(GetType(modExpandableObjectConverter))> _
		Public Property Group() As gGroupData
			Get
				Return _Group
			End Get
			Set(ByVal Value As gGroupData)
				_Group = Value
			End Set
		End Property

		Private _Emiss As gEmissionData
		<CategoryAttribute("Victim Data"), DisplayName("Emission Parameters"), DescriptionAttribute("Emission Parameters.")> _
		<TypeConverter(GetType(modExpandableObjectConverter))> _
		Public Property Emiss() As gEmissionData
			Get
				Return _Emiss
			End Get
			Set(ByVal Value As gEmissionData)
				_Emiss = Value
			End Set
		End Property

		Private _ES As gAssociatedEarthStationData
		<CategoryAttribute("Victim Data"), DisplayName("Associated Earth Station Parameters"), DescriptionAttribute("Associated Earth Station Parameters.")> _
		<TypeConverter(GetType(modExpandableObjectConverter))> _
		Public Property ES() As gAssociatedEarthStationData
			Get
				Return _ES
			End Get
			Set(ByVal Value As gAssociatedEarthStationData)
				_ES = Value
			End Set
		End Property

		''' <summary>
		''' The default range is captured in the constructors. ShouldSerializeFreqData and
		''' ResetFreqData compare against it or restore from it.
		''' </summary>
		Private _FreqData As Frequencies
		Private FreqData_Default As Frequencies

		''' <summary>
		''' The converter turns the range to and from text in the grid, and the editor supplies the
		''' drop-down editing for it.
		''' </summary>
		<CategoryAttribute("Victim Data"), DisplayName("Frequency Range"), DescriptionAttribute("Frequency data.")> _
		<TypeConverterAttribute(GetType(Coordination.Data.FrequencyConverter)), EditorAttribute(GetType(Coordination.Data.FrequencyEditor), GetType(Drawing.Design.UITypeEditor))> _
		Public Property FreqData() As Frequencies
			Get
				Return _FreqData
			End Get
			Set(ByVal Value As Frequencies)
				_FreqData = Value
			End Set
		End Property
		''' <summary>
		''' Returns True when the current range equals the default, as judged by Frequencies.Equals.
		''' </summary>
		Private Function ShouldSerializeFreqData() As Boolean
			Return FreqData.Equals(FreqData_Default)
		End Function
		Private Sub ResetFreqData()
			' Builds a new Frequencies object from the default's Data, so the default object
			' itself is never assigned to FreqData.
			FreqData = New Frequencies(FreqData_Default.Data, False, 0)
		End Sub
		Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean
			' Accepts any Frequencies instance without checking its contents. Anything else shows
			' a message and returns False.
			If TypeOf (objValue) Is Frequencies Then Return True
			Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
			Return False
		End Function

		''' <summary>
		''' The grid text (_Freq), the default, the expression text (Freq_Maths) and the parsed
		''' Freq_Value are separate. The Freq setter only stores text; Freq_Value changes only
		''' through ValidateUpdateFreq, ResetFreq or the constructors.
		''' </summary>
		Private _Freq As String, Freq_Default As Single?, Freq_Maths As String
		<CategoryAttribute("Victim Data"), DisplayName("Analysis Frequency"), DescriptionAttribute("Frequency data.")> _
		Public Property Freq() As String
			Get
				Return _Freq
			End Get
			Set(ByVal Value As String)
				_Freq = Value
			End Set
		End Property
		Private Function ShouldSerializeFreq() As Boolean
			' When Freq_Default has no value, Nullable.ToString gives an empty string, so an empty
			' Freq then counts as matching the default.
			Return (Freq = Freq_Default.ToString)
		End Function
		Private Sub ResetFreq()
			' Restores all three pieces together: the text, a cleared expression and the default
			' value. This keeps Freq and Freq_Value in step.
			Freq = Freq_Default.ToString
			Freq_Maths = ""
			Freq_Value = Freq_Default
		End Sub
		''' <summary>
		''' Holds the parsed number. It is Nothing when the text was empty.
		''' </summary>
		Public Freq_Value As Single?
		Private Function ValidateUpdateFreq(ByVal objValue As Object) As Boolean
			' Empty or null input is accepted (the function returns True) and clears both the
			' expression and the value.
			If objValue Is Nothing OrElse objValue.ToString = "" Then
				Freq_Maths = ""
				Freq_Value = Nothing
			Else
				Dim strTemp As String = objValue.ToString
				' If CommonRoutines treats the text as an expression, it is evaluated. For
				' example, if MathsParse returns 3600.0, Freq_Value becomes 3600 and Freq_Maths
				' keeps the original text.
				If CommonRoutines.IsMathsExpression(strTemp) Then
					Dim temp_value As Double? = CommonRoutines.MathsParse(strTemp)
					If temp_value IsNot Nothing Then
						Freq_Maths = strTemp
						' CSng narrows the Double result to Single, so digits beyond Single
						' precision (about 7 significant digits) are lost.
						Freq_Value = CSng(temp_value)
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Frequency.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				Else
					Dim temp_value As Single
					' A plain number goes through Single.TryParse using the current culture. For
					' "3650", Freq_Value becomes 3650 and any earlier expression text is cleared.
					' For "abc", a message is shown and False is returned, and neither Freq_Value
					' nor Freq_Maths changes.
					If Single.TryParse(strTemp, temp_value) Then
						Freq_Maths = ""
						Freq_Value = temp_value
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				End If
			End If
			' Every accepting branch ends here. Each rejection has already returned False after
			' showing its message.
			Return True
		End Function

		''' <summary>
		''' Follows the same text, default, expression and value pattern as Freq, with the value in
		''' kHz. The parameterless constructor's default of 800000 matches the width of its 3400 to
		''' 4200 MHz range (800 MHz) expressed in kHz.
		''' </summary>
		Private _OverlapBW As String, OverlapBW_Default As Single?, OverlapBW_Maths As String
		<CategoryAttribute("Victim Data"), DisplayName("Analysis Overlap Bandwidth"), DescriptionAttribute("Bandwidth of the assessed frequency overlap (kHz).")> _
		Public Property OverlapBW() As String
			Get
				Return _OverlapBW
			End Get
			Set(ByVal Value As String)
				_OverlapBW = Value
			End Set
		End Property
		Private Function ShouldSerializeOverlapBW() As Boolean
			Return (OverlapBW = OverlapBW_Default.ToString)
		End Function
		Private Sub ResetOverlapBW()
			OverlapBW = OverlapBW_Default.ToString
			OverlapBW_Maths = ""
			OverlapBW_Value = OverlapBW_Default
		End Sub
		Public OverlapBW_Value As Single?
		''' <summary>
		''' Parses exactly like ValidateUpdateFreq. A failed parse shows a message and leaves
		''' OverlapBW_Value and OverlapBW_Maths unchanged.
		''' </summary>
		Private Function ValidateUpdateOverlapBW(ByVal objValue As Object) As Boolean
			If objValue Is Nothing OrElse objValue.ToString = "" Then
				OverlapBW_Maths = ""
				OverlapBW_Value = Nothing
			Else
				Dim strTemp As String = objValue.ToString
				If CommonRoutines.IsMathsExpression(strTemp) Then
					Dim temp_value As Double? = CommonRoutines.MathsParse(strTemp)
					If temp_value IsNot Nothing Then
						OverlapBW_Maths = strTemp
						OverlapBW_Value = CSng(temp_value)
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateOverlapBW.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Overlap Bandwidth.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				Else
					Dim temp_value As Single
					If Single.TryParse(strTemp, temp_value) Then
						OverlapBW_Maths = ""
						OverlapBW_Value = temp_value
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateOverlapBW.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Overlap Bandwidth must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				End If
			End If
			Return True
		End Function

		''' <summary>
		''' Neither constructor sets AdditionalIsolation_Default, so it stays Nothing.
		''' ResetAdditionalIsolation therefore yields empty text and a Nothing value.
		''' </summary>
		Private _AdditionalIsolation As String, AdditionalIsolation_Default As Single?, AdditionalIsolation_Maths As String
		<CategoryAttribute("Victim Data"), DisplayName("Additional Isolation"), DescriptionAttribute("Additional Isolation.")> _
		Public Property AdditionalIsolation() As String
			Get
				Return _AdditionalIsolation
			End Get
			Set(ByVal Value As String)
				_AdditionalIsolation = Value
			End Set
		End Property
		Private Function ShouldSerializeAdditionalIsolation() As Boolean
			Return (AdditionalIsolation = AdditionalIsolation_Default.ToString)
		End Function
		Private Sub ResetAdditionalIsolation()
			AdditionalIsolation = AdditionalIsolation_Default.ToString
			AdditionalIsolation_Maths = ""
			AdditionalIsolation_Value = AdditionalIsolation_Default
		End Sub
		Public AdditionalIsolation_Value As Single?
		''' <summary>
		''' Same rules as ValidateUpdateFreq: empty input clears the value, an expression is
		''' evaluated, plain text must parse as a Single.
		''' </summary>
		Private Function ValidateUpdateAdditionalIsolation(ByVal objValue As Object) As Boolean
			If objValue Is Nothing OrElse objValue.ToString = "" Then
				AdditionalIsolation_Maths = ""
				AdditionalIsolation_Value = Nothing
			Else
				Dim strTemp As String = objValue.ToString
				If CommonRoutines.IsMathsExpression(strTemp) Then
					Dim temp_value As Double? = CommonRoutines.MathsParse(strTemp)
					If temp_value IsNot Nothing Then
						AdditionalIsolation_Maths = strTemp
						AdditionalIsolation_Value = CSng(temp_value)
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateAdditionalIsolation.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Additional Isolation.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				Else
					Dim temp_value As Single
					If Single.TryParse(strTemp, temp_value) Then
						AdditionalIsolation_Maths = ""
						AdditionalIsolation_Value = temp_value
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateAdditionalIsolation.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Additional Isolation must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				End If
			End If
			Return True
		End Function

		''' <summary>
		''' Stays empty with a Nothing value unless the user enters a factor, because no constructor
		''' sets its default or value.
		''' </summary>
		Private _BWAdjustmentFactor As String, BWAdjustmentFactor_Default As Single?, BWAdjustmentFactor_Maths As String
		<CategoryAttribute("Victim Data"), DisplayName("Custom Bandwidth Adjustment Factor"),
			DescriptionAttribute("Provide a custom bandwidth adjustment factor which will be used in place of the calculated value.")> _
		Public Property BWAdjustmentFactor() As String
			Get
				Return _BWAdjustmentFactor
			End Get
			Set(ByVal Value As String)
				_BWAdjustmentFactor = Value
			End Set
		End Property
		Private Function ShouldSerializeBWAdjustmentFactor() As Boolean
			Return (BWAdjustmentFactor = BWAdjustmentFactor_Default.ToString)
		End Function
		Private Sub ResetBWAdjustmentFactor()
			BWAdjustmentFactor = BWAdjustmentFactor_Default.ToString
			BWAdjustmentFactor_Maths = ""
			BWAdjustmentFactor_Value = BWAdjustmentFactor_Default
		End Sub
		Public BWAdjustmentFactor_Value As Single?
		''' <summary>
		''' Same parsing rules as the other numeric fields. A successful parse stores both the value
		''' and, for expressions, the expression text.
		''' </summary>
		Private Function ValidateUpdateBWAdjustmentFactor(ByVal objValue As Object) As Boolean
			If objValue Is Nothing OrElse objValue.ToString = "" Then
				BWAdjustmentFactor_Maths = ""
				BWAdjustmentFactor_Value = Nothing
			Else
				Dim strTemp As String = objValue.ToString
				If CommonRoutines.IsMathsExpression(strTemp) Then
					Dim temp_value As Double? = CommonRoutines.MathsParse(strTemp)
					If temp_value IsNot Nothing Then
						BWAdjustmentFactor_Maths = strTemp
						BWAdjustmentFactor_Value = CSng(temp_value)
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateBWAdjustmentFactor.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Bandwidth Adjustment Factor.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				Else
					Dim temp_value As Single
					If Single.TryParse(strTemp, temp_value) Then
						BWAdjustmentFactor_Maths = ""
						BWAdjustmentFactor_Value = temp_value
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateBWAdjustmentFactor.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Bandwidth Adjustment Factor must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				End If
			End If
			Return True
		End Function


		''' <summary>
		''' Like BWAdjustmentFactor, this starts empty and Nothing, since neither constructor
		''' assigns a default or a value.
		''' </summary>
		Private _RequiredCI As String, RequiredCI_Default As Single?, RequiredCI_Maths As String
		<CategoryAttribute("Victim Data"), DisplayName("Custom Required C/I"),
			DescriptionAttribute("Provide a custom required C/I which will be used in place of the calculated value.")> _
		Public Property RequiredCI() As String
			Get
				Return _RequiredCI
			End Get
			Set(ByVal Value As String)
				_RequiredCI = Value
			End Set
		End Property
		Private Function ShouldSerializeRequiredCI() As Boolean
			Return (RequiredCI = RequiredCI_Default.ToString)
		End Function
		Private Sub ResetRequiredCI()
			RequiredCI = RequiredCI_Default.ToString
			RequiredCI_Maths = ""
			RequiredCI_Value = RequiredCI_Default
		End Sub
		Public RequiredCI_Value As Single?
		''' <summary>
		''' Same parsing rules as ValidateUpdateFreq. A rejected entry keeps the previous
		''' RequiredCI_Value.
		''' </summary>
		Private Function ValidateUpdateRequiredCI(ByVal objValue As Object) As Boolean
			If objValue Is Nothing OrElse objValue.ToString = "" Then
				RequiredCI_Maths = ""
				RequiredCI_Value = Nothing
			Else
				Dim strTemp As String = objValue.ToString
				If CommonRoutines.IsMathsExpression(strTemp) Then
					Dim temp_value As Double? = CommonRoutines.MathsParse(strTemp)
					If temp_value IsNot Nothing Then
						RequiredCI_Maths = strTemp
						RequiredCI_Value = CSng(temp_value)
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateRequiredCI.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Required C/I.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				Else
					Dim temp_value As Single
					If Single.TryParse(strTemp, temp_value) Then
						RequiredCI_Maths = ""
						RequiredCI_Value = temp_value
					Else
						Main.MessageBox(Nothing, "frmCIDownlink.gInputDataVictim.ValidateUpdateRequiredCI.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Required C/I must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
						Return False
					End If
				End If
			End If
			Return True
		End Function

		''' <summary>
		''' Note_Default is not set by either constructor, so it stays Nothing. VB's string = treats
		''' Nothing and "" as equal, so an empty note matches the default.
		''' </summary>
		Private _Note As String
		Private Note_Default As String
		<CategoryAttribute("Victim Data"), DisplayName("Note"), DescriptionAttribute("Note - provides a place to create notes associated with this data."), _
			TypeConverter(GetType(NoteConverter)), EditorAttribute(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(Drawing.Design.UITypeEditor))> _
		Public Property Note() As String
			Get
				Return _Note
			End Get
			Set(ByVal Value As String)
				_Note = Value
			End Set
		End Property
		Private Function ShouldSerializeNote() As Boolean
			Return (Note = Note_Default)
		End Function
		Private Sub ResetNote()
			Note = Note_Default
		End Sub
		''' <summary>
		''' Accepts any value, so every note text passes.
		''' </summary>
		Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean
			'Validate if required!
			Return True
		End Function

		''' <summary>
		''' Wraps freshly created, empty core objects. The default range is 3400 to 4200 MHz, the
		''' analysis frequency is its lower edge of 3400, and the overlap bandwidth is 800000 kHz.
		''' </summary>
		Public Sub New()
			Notice = New gNoticeData(New cNoticeData)
			Beam = New gBeamData(New cBeamData)
			Group = New gGroupData(New cGroupData)
			Emiss = New gEmissionData(New cEmissionData)
			ES = New gAssociatedEarthStationData(New cAssociatedEarthStationData)

			FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0)
			' The default is kept as a separate object via Clone, so ShouldSerializeFreqData and
			' ResetFreqData work against the starting range.
			FreqData_Default = FreqData.Clone

			Freq_Default = 3400
			Freq_Value = 3400
			' The grid text is built from the value, so Freq shows "3400" and stays consistent
			' with Freq_Value.
			Freq = Freq_Value.ToString

			OverlapBW_Default = 800000
			OverlapBW_Value = 800000
			OverlapBW = OverlapBW_Value.ToString
		End Sub

		''' <summary>
		''' Walks up the victim emission's Parent chain: one level to the group, two to the beam,
		''' three to the notice. Each level is cloned before wrapping, as is the earth station.
		''' </summary>
		Public Sub New(ByVal obj As ResultDownlink)
			Dim objNotice As cNoticeData = obj.vEmiss.Parent.Parent.Parent.Clone
			Dim objBeam As cBeamData = obj.vEmiss.Parent.Parent.Clone
			' The beam copy has its diagrams cleared, and HideFieldsNotNeeded also hides the
			' diagrams field.
			objBeam.Diagrams = Nothing
			Dim objGroup As cGroupData = obj.vEmiss.Parent.Clone
			Dim objEmiss As cEmissionData = obj.vEmiss.Clone
			Dim objES As cAssociatedEarthStationData = obj.vES.Clone

			Notice = New gNoticeData(objNotice)
			Beam = New gBeamData(objBeam)
			Group = New gGroupData(objGroup)
			Emiss = New gEmissionData(objEmiss)
			ES = New gAssociatedEarthStationData(objES)

			' Two separate clones are made so that the current range and the default range are
			' distinct objects.
			FreqData = objGroup.Freq.Clone
			FreqData_Default = objGroup.Freq.Clone

			' The analysis frequency default comes from obj.freq.overlap expressed in MHz. Default
			' and value start equal, so Freq initially counts as default.
			Freq_Default = Convert.ToSingle(obj.freq.overlap(Frequency.enumType.MHz))
			Freq_Value = Convert.ToSingle(obj.freq.overlap(Frequency.enumType.MHz))
			Freq = Freq_Value.ToString

			' The overlap bandwidth is taken in kHz. For example, an overlap 100 MHz wide gives a
			' default and value of 100000.
			OverlapBW_Default = Convert.ToSingle(obj.freq.overlap.Bandwidth(Frequency.enumType.kHz))
			OverlapBW_Value = Convert.ToSingle(obj.freq.overlap.Bandwidth(Frequency.enumType.kHz))
			OverlapBW = OverlapBW_Value.ToString
		End Sub

		''' <summary>
		''' Turns off display flags for fields this form does not use. Nothing here switches them
		''' back on, so for this object the call is one-way.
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
			ES.showESType = False
			ES.showLocation = False
			ES.showRefSitSE = False
		End Sub

		''' <summary>
		''' Merges each wrapper's report variables, all requested with the "V" prefix, into one
		''' dictionary. The order Notice, Beam, Group, Emission, ES sets precedence, because when a
		''' key repeats, the first part to supply it wins.
		''' </summary>
		Public Function ReportVariables() As Dictionary(Of String, String)
			Dim objDataList As New Dictionary(Of String, String)

			'Notice data
			For Each data In Notice.ReportVariables("V")
				' The ContainsKey check skips duplicate keys, which Dictionary.Add would otherwise
				' reject with an ArgumentException.
				If Not objDataList.ContainsKey(data.Key) Then objDataList.Add(data.Key, data.Value)
			Next
			'Beam Data
			For Each data In Beam.ReportVariables("V")
				If Not objDataList.ContainsKey(data.Key) Then objDataList.Add(data.Key, data.Value)
			Next
			'Group Data
			For Each data In Group.ReportVariables("V")
				If Not objDataList.ContainsKey(data.Key) Then objDataList.Add(data.Key, data.Value)
			Next
			'Emission Data
			For Each data In Emiss.ReportVariables("V")
				If Not objDataList.ContainsKey(data.Key) Then objDataList.Add(data.Key, data.Value)
			Next
			'ES Data
			For Each data In ES.ReportVariables("V")
				If Not objDataList.ContainsKey(data.Key) Then objDataList.Add(data.Key, data.Value)
			Next

			Return objDataList
		End Function
	End Class

	'##################################
End Class
