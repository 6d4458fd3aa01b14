' Holds the victim-side inputs as one object for a property grid: five wrapped data blocks
' (notice, beam, group, emission, associated earth station), a frequency range, five numeric
' fields that take either plain numbers or maths expressions, and a free-text note. Each numeric
' field keeps three linked pieces of state: the text as typed, the expression text when one was
' used, and the parsed nullable Single exposed as a public field. A ValidateUpdate method fills
' the parsed pieces from a candidate value, while the ShouldSerialize and Reset methods compare
' against, or restore, a per-field default captured at construction. Objects are built either with
' fixed defaults or from an existing result, and can then be trimmed with HideFieldsNotNeeded,
' flattened for reports and copied with Clone.
#Region "Imports"
Imports ZendaDor.Coordination
Imports CommonRoutines = ZendaDor.Coordination.Data.CommonRoutines
Imports System.Runtime.Serialization
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination.CI
Imports ZendaDor.Coordination.UI
Imports System.ComponentModel
Imports System.ComponentModel.Design
#End Region

Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

    <Serializable>
    Partial Public Class gInputDataVictim
        Implements ISerializable

#Region "Notice"

        ''' <summary>
        ''' NonSerialized on an event applies to its hidden delegate field, so subscribed handlers
        ''' are left out when the object is serialized. Clone below does not copy them either, so a
        ''' copy starts with no subscribers.
        ''' </summary>
        <NonSerialized>
        Public Event MoveOrbitalPositionRoutine As EventHandler(Of gNoticeData.MoveEventArgs)

        ''' <summary>
        ''' The expandable converter lets the property grid open the block as nested rows. Both
        ''' constructors create the instance, so it is not Nothing unless it is later set so.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Network Parameters")>
        <Description("Victim Network Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Notice As gNoticeData

#End Region

#Region "Beam"

        ''' <summary>
        ''' Shown as an expandable nested block like Notice. The constructor from a result fills it
        ''' from a cloned beam whose Diagrams are cleared.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Beam Parameters")>
        <Description("Victim Beam Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Beam As gBeamData

#End Region

#Region "Group"

        ''' <summary>
        ''' Group block. In the result constructor it also supplies the frequency range that is
        ''' copied into FreqData and FreqData_Default.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Group Parameters")>
        <Description("Group Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Group As gGroupData

#End Region

#Region "Emission"

        ''' <summary>
        ''' Emission block. In the result constructor the emission is the starting point from which
        ''' the group, beam and notice are reached through successive Parent links.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Emission Parameters")>
        <Description("Emission Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property Emiss As gEmissionData

#End Region

#Region "Associated Earth Station"

        ''' <summary>
        ''' Associated earth station block, taken from the result's vES rather than from the Parent
        ''' chain.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Associated Earth Station Parameters")>
        <Description("Associated Earth Station Parameters.")>
        <TypeConverter(GetType(modExpandableObjectConverter))>
        Public Property ES As gAssociatedEarthStationData

#End Region

#Region "Frequency"

        ''' <summary>
        ''' Frequency range edited through a custom editor and shown as text by its converter.
        ''' Unlike the numeric fields, it is stored directly as a Frequencies object rather than as
        ''' text plus a parsed value.
        ''' </summary>
        <Category("Victim Data")>
        <DisplayName("Frequency Range")>
        <Description("Frequency data.")>
        <Editor(GetType(FrequencyEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(FrequencyConverter))>
        Public Property FreqData As Frequencies

        ''' <summary>
        ''' Snapshot of the range taken at construction. Reset and ShouldSerialize work against it,
        ''' so it must be set before either is used.
        ''' </summary>
        Private FreqData_Default As Frequencies

        ''' <summary>
        ''' The component model finds ShouldSerialize{Name} and Reset{Name} by name through
        ''' reflection. That is how the property grid decides whether a value is shown as changed
        ''' and whether its Reset command applies.
        ''' </summary>
        Private Function ShouldSerializeFreqData() As Boolean

            ' The result depends on how Frequencies implements Equals. The call throws if FreqData
            ' is Nothing, which Clone can produce when the source range or its Data is Nothing.
            Return Me.FreqData.Equals(Me.FreqData_Default)

        End Function

        Private Sub ResetFreqData()

            ' Builds a new Frequencies from the default's Data instead of assigning the default
            ' object itself, so FreqData and FreqData_Default remain different Frequencies
            ' objects.
            Me.FreqData = New Frequencies(Me.FreqData_Default.Data, False, 0L)

        End Sub

        ''' <summary>
        ''' Checks only the type, so any Frequencies object passes. Anything else, including Nothing
        ''' (TypeOf Nothing Is Frequencies is False), shows a warning and returns False.
        ''' </summary>
        Private Function ValidateUpdateFreqData(ByVal objValue As Object) As Boolean

            ' Assigning to the function name sets the return value, so each Exit Function below
            ' returns False.
            ValidateUpdateFreqData = False
            If (Not TypeOf objValue Is Frequencies) Then
                Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateFreqData.UnableToParse", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency Data is of an incorrect format.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Exit Function
            End If

            Return True

        End Function

        ''' <summary>
        ''' Raw text of the analysis frequency as typed. Its numeric meaning lives in Freq_Value and
        ''' Freq_Maths, which this setter does not touch, so they change only through
        ''' ValidateUpdateFreq, ResetFreq, a constructor or Clone.
        ''' </summary>
        Private _Freq As String

        <Category("Victim Data")>
        <DisplayName("Analysis Frequency")>
        <Description("Frequency data.")>
        Public Property Freq As String
            Get
                Freq = _Freq
            End Get
            Set(value As String)
                _Freq = value
            End Set
        End Property

        ''' <summary>
        ''' Compares the text with the default's ToString. A Nullable with no value gives an empty
        ''' string, so with no default an empty text matches. For a default of 3400 the text must be
        ''' exactly "3400".
        ''' </summary>
        Private Function ShouldSerializeFreq() As Boolean

            Return Freq = Me.Freq_Default.ToString

        End Function

        ''' <summary>
        ''' Restores all three pieces together so that text, expression and value agree again. For
        ''' the parameterless constructor this gives text "3400", no expression and value 3400.
        ''' </summary>
        Private Sub ResetFreq()

            Me.Freq = Me.Freq_Default.ToString
            Me.Freq_Maths = ""
            Me.Freq_Value = Me.Freq_Default

        End Sub

        ''' <summary>
        ''' Decides how the candidate is read, in this order: Nothing or empty text clears the value
        ''' to Nothing and succeeds; text that CommonRoutines recognises as an expression is
        ''' evaluated by MathsParse; anything else must parse as a Single. On failure a message is
        ''' shown, Maths and Value are left unchanged, and False is returned. The Freq text property
        ''' itself is never written here.
        ''' </summary>
        Private Function ValidateUpdateFreq(ByVal objValue As Object) As Boolean

            ValidateUpdateFreq = False
            ' An empty entry is allowed and means no value, so any reader of Freq_Value has to
            ' handle Nothing.
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.Freq_Maths = ""
                Me.Freq_Value = Nothing
            ElseIf CommonRoutines.IsMathsExpression(objValue.ToString) Then
                ' MathsParse returns a nullable Double, and Nothing from it is treated as an
                ' expression that could not be evaluated.
                Dim dblValue As Double? = CommonRoutines.MathsParse(objValue.ToString)
                If dblValue Is Nothing Then
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateFreq.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Frequency.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                Else
                    ' The expression text is kept alongside its result. The Double result is
                    ' narrowed into the Single? field, so precision beyond Single is dropped.
                    Me.Freq_Maths = objValue.ToString
                    Me.Freq_Value = dblValue
                End If
            Else
                Dim sngValue As Single
                ' Single.TryParse uses the current culture, so the decimal separator follows the
                ' machine's settings. For example, under a culture with a dot separator, "12.5"
                ' gives Freq_Maths "" and Freq_Value 12.5.
                If Single.TryParse(objValue.ToString, sngValue) Then
                    Me.Freq_Maths = ""
                    Me.Freq_Value = sngValue
                Else
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateFreq.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Frequency must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Default frequency: 3400 in the parameterless constructor, otherwise the result's overlap
        ''' expressed in MHz.
        ''' </summary>
        Private Freq_Default As Single?

        ''' <summary>
        ''' Holds the expression text when the value came from an expression. It is an empty string
        ''' after a plain number, and Nothing before any update.
        ''' </summary>
        Private Freq_Maths As String
        ''' <summary>
        ''' Parsed value; Nothing means no frequency was given.
        ''' </summary>
        Public Freq_Value As Single?

#End Region

#Region "OverlapBW"

        ''' <summary>
        ''' Raw overlap bandwidth text, following the same three-part pattern as Freq with
        ''' OverlapBW_Maths and OverlapBW_Value.
        ''' </summary>
        Private _OverlapBW As String

        <Category("Victim Data")>
        <DisplayName("Analysis Overlap Bandwidth")>
        <Description("Bandwidth of the assessed frequency overlap (kHz).")>
        Public Property OverlapBW As String
            Get
                OverlapBW = _OverlapBW
            End Get
            Set(value As String)
                _OverlapBW = value
            End Set
        End Property

        Private Function ShouldSerializeOverlapBW() As Boolean

            Return Me.OverlapBW = Me.OverlapBW_Default.ToString

        End Function

        Private Sub ResetOverlapBW()

            ' With the parameterless default of 800000, reset gives text "800000" and value
            ' 800000.
            Me.OverlapBW = Me.OverlapBW_Default.ToString
            Me.OverlapBW_Maths = ""
            Me.OverlapBW_Value = Me.OverlapBW_Default

        End Sub

        ''' <summary>
        ''' Same rules and order as ValidateUpdateFreq, writing OverlapBW_Maths and OverlapBW_Value,
        ''' with the value in kHz per the property's description.
        ''' </summary>
        Private Function ValidateUpdateOverlapBW(ByVal objValue As Object) As Boolean

            ValidateUpdateOverlapBW = False
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.OverlapBW_Maths = ""
                Me.OverlapBW_Value = Nothing
            ElseIf CommonRoutines.IsMathsExpression(objValue.ToString) Then
                Dim dblValue As Double? = CommonRoutines.MathsParse(objValue.ToString)
                If dblValue Is Nothing Then
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateOverlapBW.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Overlap Bandwidth.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                Else
                    Me.OverlapBW_Maths = objValue.ToString
                    Me.OverlapBW_Value = dblValue
                End If
            Else
                Dim sngValue As Single
                If Single.TryParse(objValue.ToString, sngValue) Then
                    Me.OverlapBW_Maths = ""
                    Me.OverlapBW_Value = sngValue
                Else
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateOverlapBW.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Overlap Bandwidth must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                End If
            End If

            Return True

        End Function

        ''' <summary>
        ''' Default bandwidth in kHz. The parameterless constructor sets 800000, which matches its
        ''' 3400 to 4200 MHz range: 800 MHz is 800000 kHz.
        ''' </summary>
        Private OverlapBW_Default As Single?

        Private OverlapBW_Maths As String
        Public OverlapBW_Value As Single?

#End Region

#Region "AdditionalIsolation"

        ''' <summary>
        ''' Additional isolation text. Neither constructor assigns a default, so the default is
        ''' Nothing and its ToString is empty.
        ''' </summary>
        Private _AdditionalIsolation As String

        <Category("Victim Data")>
        <DisplayName("Additional Isolation")>
        <Description("Additional Isolation.")>
        Public Property AdditionalIsolation As String
            Get
                AdditionalIsolation = _AdditionalIsolation
            End Get
            Set(value As String)
                _AdditionalIsolation = value
            End Set
        End Property

        Private Function ShouldSerializeAdditionalIsolation() As Boolean

            ' With the default left as Nothing, this compares against an empty string.
            Return Me.AdditionalIsolation = Me.AdditionalIsolation_Default.ToString

        End Function

        Private Sub ResetAdditionalIsolation()

            ' With no default, reset gives empty text, no expression and value Nothing.
            Me.AdditionalIsolation = Me.AdditionalIsolation_Default.ToString
            Me.AdditionalIsolation_Maths = ""
            Me.AdditionalIsolation_Value = Me.AdditionalIsolation_Default

        End Sub

        ''' <summary>
        ''' Same three-way parse as ValidateUpdateFreq, writing AdditionalIsolation_Maths and
        ''' AdditionalIsolation_Value.
        ''' </summary>
        Private Function ValidateUpdateAdditionalIsolation(ByVal objValue As Object) As Boolean

            ValidateUpdateAdditionalIsolation = False
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.AdditionalIsolation_Maths = ""
                Me.AdditionalIsolation_Value = Nothing
            ElseIf CommonRoutines.IsMathsExpression(objValue.ToString) Then
                Dim dblValue As Double? = CommonRoutines.MathsParse(objValue.ToString)
                If dblValue Is Nothing Then
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateAdditionalIsolation.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Additional Isolation.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                Else
                    Me.AdditionalIsolation_Maths = objValue.ToString
                    Me.AdditionalIsolation_Value = dblValue
                End If
            Else
                Dim sngValue As Single
                If Single.TryParse(objValue.ToString, sngValue) Then
                    Me.AdditionalIsolation_Maths = ""
                    Me.AdditionalIsolation_Value = sngValue
                Else
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateAdditionalIsolation.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Additional Isolation must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                End If
            End If

            Return True

        End Function

        Private AdditionalIsolation_Default As Single?

        Private AdditionalIsolation_Maths As String
        Public AdditionalIsolation_Value As Single?

#End Region

#Region "BWAdjustmentFactor"

        ''' <summary>
        ''' Optional override that, per its description, replaces a calculated factor. No
        ''' constructor sets a default, so it starts with Nothing text and a Nothing value.
        ''' </summary>
        Private _BWAdjustmentFactor As String

        <Category("Victim Data")>
        <DisplayName("Custom Bandwidth Adjustment Factor")>
        <Description("Provide a custom bandwidth adjustment factor which will be used in place of the calculated value.")>
        Public Property BWAdjustmentFactor As String
            Get
                BWAdjustmentFactor = _BWAdjustmentFactor
            End Get
            Set(value As String)
                _BWAdjustmentFactor = value
            End Set
        End Property

        Private Function ShouldSerializeBWAdjustmentFactor() As Boolean

            Return Me.BWAdjustmentFactor = Me.BWAdjustmentFactor_Default.ToString

        End Function

        Private Sub ResetBWAdjustmentFactor()

            Me.BWAdjustmentFactor = Me.BWAdjustmentFactor_Default.ToString
            Me.BWAdjustmentFactor_Maths = ""
            Me.BWAdjustmentFactor_Value = Me.BWAdjustmentFactor_Default

        End Sub

        ''' <summary>
        ''' Same three-way parse as ValidateUpdateFreq. An empty entry sets BWAdjustmentFactor_Value
        ''' to Nothing, which is how the absence of a custom factor is held here.
        ''' </summary>
        Private Function ValidateUpdateBWAdjustmentFactor(ByVal objValue As Object) As Boolean

            ValidateUpdateBWAdjustmentFactor = False
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.BWAdjustmentFactor_Maths = ""
                Me.BWAdjustmentFactor_Value = Nothing
            ElseIf CommonRoutines.IsMathsExpression(objValue.ToString) Then
                Dim dblValue As Double? = CommonRoutines.MathsParse(objValue.ToString)
                If dblValue Is Nothing Then
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateBWAdjustmentFactor.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Bandwidth Adjustment Factor.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                Else
                    Me.BWAdjustmentFactor_Maths = objValue.ToString
                    Me.BWAdjustmentFactor_Value = dblValue
                End If
            Else
                Dim sngValue As Single
                If Single.TryParse(objValue.ToString, sngValue) Then
                    Me.BWAdjustmentFactor_Maths = ""
                    Me.BWAdjustmentFactor_Value = sngValue
                Else
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateBWAdjustmentFactor.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Bandwidth Adjustment Factor must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                End If
            End If

            Return True

        End Function

        Private BWAdjustmentFactor_Default As Single?

        Private BWAdjustmentFactor_Maths As String
        Public BWAdjustmentFactor_Value As Single?

#End Region

#Region "RequiredCI"

        ''' <summary>
        ''' Optional required C/I override. As with BWAdjustmentFactor, no constructor gives it a
        ''' default.
        ''' </summary>
        Private _RequiredCI As String

        <Category("Victim Data")>
        <DisplayName("Custom Required C/I")>
        <Description("Provide a custom required C/I which will be used in place of the calculated value.")>
        Public Property RequiredCI As String
            Get
                RequiredCI = _RequiredCI
            End Get
            Set(value As String)
                _RequiredCI = value
            End Set
        End Property

        Private Function ShouldSerializeRequiredCI() As Boolean

            Return Me.RequiredCI = Me.RequiredCI_Default.ToString

        End Function

        Private Sub ResetRequiredCI()

            Me.RequiredCI = Me.RequiredCI_Default.ToString
            Me.RequiredCI_Maths = ""
            Me.RequiredCI_Value = Me.RequiredCI_Default

        End Sub

        ''' <summary>
        ''' Same parse rules as the other numeric fields; an empty entry leaves RequiredCI_Value as
        ''' Nothing.
        ''' </summary>
        Private Function ValidateUpdateRequiredCI(ByVal objValue As Object) As Boolean

            ValidateUpdateRequiredCI = False
            If objValue Is Nothing OrElse objValue.ToString = "" Then
                Me.RequiredCI_Maths = ""
                Me.RequiredCI_Value = Nothing
            ElseIf CommonRoutines.IsMathsExpression(objValue.ToString) Then
                Dim dblValue As Double? = CommonRoutines.MathsParse(objValue.ToString)
                If dblValue Is Nothing Then
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateRequiredCI.UnableToParse", "Unable to Parse", frmMessage.enumMessage.typExclamation, "Could not parse maths expression specified for Required C/I.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                Else
                    Me.RequiredCI_Maths = objValue.ToString
                    Me.RequiredCI_Value = dblValue
                End If
            Else
                Dim sngValue As Single
                If Single.TryParse(objValue.ToString, sngValue) Then
                    Me.RequiredCI_Maths = ""
                    Me.RequiredCI_Value = sngValue
                Else
                    Main.MessageBox(Nothing, "frmCIBI.gInputDataVictim.ValidateUpdateRequiredCI.InvalidFormat", "Invalid Format", frmMessage.enumMessage.typExclamation, "Required C/I must be a numeric value.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Exit Function
                End If
            End If

            Return True

        End Function

        Private RequiredCI_Default As Single?

        Private RequiredCI_Maths As String
        Public RequiredCI_Value As Single?

#End Region

#Region "Note"

        ''' <summary>
        ''' Multi-line note edited through MultilineStringEditor. It has no parsed form, so only the
        ''' text is stored.
        ''' </summary>
        Private _Note As String

        <Category("Victim Data")>
        <DisplayName("Note")>
        <Description("Note - provides a place to create notes associated with this data.")>
        <Editor(GetType(MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
        <TypeConverter(GetType(NoteConverter))>
        Public Property Note As String
            Get
                Note = _Note
            End Get
            Set(value As String)
                _Note = value
            End Set
        End Property

        Private Function ShouldSerializeNote() As Boolean

            ' Compared directly as strings. In VB a Nothing string equals an empty string under =,
            ' so an empty note matches a Nothing default.
            Return Me.Note = Me.Note_Default

        End Function

        Private Sub ResetNote()

            Me.Note = Me.Note_Default

        End Sub

        ''' <summary>
        ''' Accepts any value, so the note never fails validation.
        ''' </summary>
        Private Function ValidateUpdateNote(ByVal objValue As Object) As Boolean

            Return True

        End Function

        ''' <summary>
        ''' Never assigned by either constructor, so it stays Nothing unless Clone copies another
        ''' value in.
        ''' </summary>
        Private Note_Default As String

#End Region

        ''' <summary>
        ''' Builds a standalone victim whose blocks wrap freshly constructed data objects, with a
        ''' default 3400 to 4200 MHz range. Clone also starts from this constructor and then
        ''' overwrites the fields it copies.
        ''' </summary>
        Public Sub New()
            Me.Notice = New gNoticeData(New cNoticeData)
            Me.Beam = New gBeamData(New cBeamData)
            Me.Group = New gGroupData(New cGroupData)
            Me.Emiss = New gEmissionData(New cEmissionData)
            Me.ES = New gAssociatedEarthStationData(New cAssociatedEarthStationData)

            ' The list holds a single range whose edges are given as strings in MHz.
            Me.FreqData = New Frequencies(New List(Of Frequency) From {New Frequency("3400", "4200", Frequency.enumType.MHz)}, True, 0L)
            ' The default is a clone, so it is a separate object from FreqData.
            Me.FreqData_Default = Me.FreqData.Clone
            ' 3400 is the lower edge of the range above, and the 800000 kHz bandwidth below equals
            ' that range's 800 MHz width.
            Me.Freq_Default = 3400
            Me.Freq_Value = 3400
            ' The text is produced from the value so that all three pieces agree and
            ' ShouldSerializeFreq compares "3400" with "3400".
            Me.Freq = Me.Freq_Value.ToString
            Me.OverlapBW_Default = 800000
            Me.OverlapBW_Value = 800000
            Me.OverlapBW = Me.OverlapBW_Value.ToString
        End Sub

        ''' <summary>
        ''' Builds the victim from a result. Data objects are reached from the result's emission
        ''' through its Parent chain and from its earth station, and each is cloned before being
        ''' wrapped. The frequency and bandwidth defaults come from the result's overlap.
        ''' </summary>
        Public Sub New(ByVal obj As ResultBI)
            Dim objNoticeData As Coordination.Data.cNoticeData
            Dim objBeamData As Coordination.Data.cBeamData
            Dim objGroupData As Coordination.Data.cGroupData
            Dim objEmissionData As Coordination.Data.cEmissionData
            Dim objESData As Coordination.Data.cAssociatedEarthStationData

            ' Going up from the emission, three Parent steps reach the notice, two reach the beam
            ' and one reaches the group, as the declared types of the targets show.
            objNoticeData = obj.vEmiss.Parent.Parent.Parent.Clone
            objBeamData = obj.vEmiss.Parent.Parent.Clone
            ' Diagrams are cleared on the cloned beam only. HideFieldsNotNeeded also hides the
            ' beam's diagrams field.
            objBeamData.Diagrams = Nothing
            objGroupData = obj.vEmiss.Parent.Clone
            objEmissionData = obj.vEmiss.Clone
            objESData = obj.vES.Clone

            Me.Notice = New Coordination.Data.gNoticeData(objNoticeData)
            Me.Beam = New Coordination.Data.gBeamData(objBeamData)
            Me.Group = New Coordination.Data.gGroupData(objGroupData)
            Me.Emiss = New Coordination.Data.gEmissionData(objEmissionData)
            Me.ES = New Coordination.Data.gAssociatedEarthStationData(objESData)

            ' Two separate clones, so FreqData and its default start equal but are distinct
            ' objects.
            Me.FreqData = objGroupData.Freq.Clone
            Me.FreqData_Default = objGroupData.Freq.Clone
            ' The overlap is read in MHz here, while its Bandwidth below is read in kHz, the unit
            ' named in OverlapBW's description.
            Me.Freq_Default = obj.freq.overlap(Frequency.enumType.MHz)
            Me.Freq_Value = obj.freq.overlap(Frequency.enumType.MHz)
            Me.Freq = Me.Freq_Value.ToString
            Me.OverlapBW_Default = obj.freq.overlap.Bandwidth(Frequency.enumType.kHz)
            Me.OverlapBW_Value = obj.freq.overlap.Bandwidth(Frequency.enumType.kHz)
            Me.OverlapBW = Me.OverlapBW_Value.ToString
        End Sub

        ''' <summary>
        ''' Switches off display flags on the wrapped blocks for fields marked as not applicable to
        ''' a victim. It dereferences every block, so it must run after construction. It changes
        ''' visibility only; the data behind the hidden fields is kept.
        ''' </summary>
        Public Sub HideFieldsNotNeeded()
            'the following fields are not applicable to victim definition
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
        ''' Merges the report variables of the five blocks, each requested with the prefix "V", into
        ''' one dictionary. Blocks are read in the order notice, beam, group, emission, earth
        ''' station, and a key already present is skipped, so the first block to supply a key wins.
        ''' The numeric fields, frequency range and note are not included.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim dic As New Dictionary(Of String, String)

            For Each kvp As KeyValuePair(Of String, String) In Me.Notice.ReportVariables("V")
                ' The ContainsKey check keeps Add from throwing on a duplicate key.
                If Not dic.ContainsKey(kvp.Key) Then
                    dic.Add(kvp.Key, kvp.Value)
                End If
            Next
            For Each kvp As KeyValuePair(Of String, String) In Me.Beam.ReportVariables("V")
                If Not dic.ContainsKey(kvp.Key) Then
                    dic.Add(kvp.Key, kvp.Value)
                End If
            Next
            For Each kvp As KeyValuePair(Of String, String) In Me.Group.ReportVariables("V")
                If Not dic.ContainsKey(kvp.Key) Then
                    dic.Add(kvp.Key, kvp.Value)
                End If
            Next
            For Each kvp As KeyValuePair(Of String, String) In Me.Emiss.ReportVariables("V")
                If Not dic.ContainsKey(kvp.Key) Then
                    dic.Add(kvp.Key, kvp.Value)
                End If
            Next
            For Each kvp As KeyValuePair(Of String, String) In Me.ES.ReportVariables("V")
                If Not dic.ContainsKey(kvp.Key) Then
                    dic.Add(kvp.Key, kvp.Value)
                End If
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Makes a copy through the parameterless constructor, then overwrites its defaults field
        ''' by field. Blocks are copied with their own Clone methods, frequency ranges are rebuilt
        ''' from their Data, and strings and nullable Singles are assigned directly.
        ''' </summary>
        Public Function Clone() As gInputDataVictim
            Dim clsMe As New gInputDataVictim

            With clsMe
                .Notice = Me.Notice.Clone
                .Beam = Me.Beam.Clone
                .Group = Me.Group.Clone
                .Emiss = Me.Emiss.Clone
                .ES = Me.ES.Clone
                ' A missing range, or one with no Data, becomes Nothing in the copy rather than
                ' the constructor's default range.
                If (Not Me.FreqData Is Nothing) AndAlso (Not Me.FreqData.Data Is Nothing) Then
                    .FreqData = New Frequencies(Me.FreqData.Data, False, 0L)
                Else
                    .FreqData = Nothing
                End If
                If (Not Me.FreqData_Default Is Nothing) AndAlso (Not Me.FreqData_Default.Data Is Nothing) Then
                    .FreqData_Default = New Frequencies(Me.FreqData_Default.Data, False, 0L)
                Else
                    .FreqData_Default = Nothing
                End If
                ' Text, default, expression and value are copied together so that the copy's
                ' three-part state matches the original exactly.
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

            Return clsMe
        End Function

    End Class

End Class
