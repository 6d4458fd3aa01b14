' Gives the downlink C/I form's interferer input and result objects what a PropertyGrid needs.
' gInputDataInterferer sends each grid request (undo label, should-serialize test, reset text,
' reset) to its Notice, Beam, Group or Emiss sub-object, picked by the name of the grid item's
' parent property. An empty parent name means the property sits directly on the interferer. It
' also re-raises Notice's orbital-position move event as its own and serializes its fields under
' short keys. gResult wraps one Result in read-only display objects and flattens its values into a
' report dictionary of rounded and full-precision strings.
Imports System.ComponentModel
Imports ZendaDor.Coordination.CI
Imports ZendaDor.Coordination.Data

Partial Public Class frmCI_Downlink : Inherits frmDock : Implements frmDockInterface

    Partial Public Class gInputDataInterferer : Implements Runtime.Serialization.ISerializable

#Region " History Event Handlers "

        ''' <summary>
        ''' Builds the undo caption as preFix &amp; " Interferer " &amp; a display name, which comes
        ''' from the matching sub-object's PropertyName or is fixed text for the two top-level
        ''' properties. For example, preFix "Edit" on the top-level Note gives "Edit Interferer
        ''' Note". Any case that is not handled returns an empty string.
        ''' </summary>
        Public Function UndoLabel(ByVal obj As GridItem, ByVal preFix As String) As String

            Dim label As String
            Dim PropertyName As String
            PropertyName = obj.PropertyDescriptor.Name

            Dim ComponentName As String
            ComponentName = ""
            ' A parent that is missing, or has no descriptor, leaves ComponentName empty, so the
            ' item is handled as a property of the interferer itself and not of a sub-object.
            If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then ComponentName = obj.Parent.PropertyDescriptor.Name

            Select Case ComponentName
                Case "Notice"
                    ' OrbitalPosition under Notice is deliberately routed to the empty default
                    ' label instead of getting a Notice-specific caption.
                    If PropertyName = "OrbitalPosition" Then GoTo DefaultLabel
                    ' The type test keeps the CType cast from failing when a parent happens to be
                    ' named Notice but holds some other value; such items fall back to the empty
                    ' label.
                    If TypeOf obj.Parent.Value Is gNoticeData Then
                        label = preFix & " Interferer " & CType(obj.Parent.Value, gNoticeData).PropertyName(PropertyName)
                    Else
                        GoTo DefaultLabel
                    End If
                Case "Beam"
                    If TypeOf obj.Parent.Value Is gBeamData Then
                        label = preFix & " Interferer " & CType(obj.Parent.Value, gBeamData).PropertyName(PropertyName)
                    Else
                        GoTo DefaultLabel
                    End If
                Case "Group"
                    If TypeOf obj.Parent.Value Is gGroupData Then
                        label = preFix & " Interferer " & CType(obj.Parent.Value, gGroupData).PropertyName(PropertyName)
                    Else
                        GoTo DefaultLabel
                    End If
                Case "Emiss"
                    If TypeOf obj.Parent.Value Is gEmissionData Then
                        label = preFix & " Interferer " & CType(obj.Parent.Value, gEmissionData).PropertyName(PropertyName)
                    Else
                        GoTo DefaultLabel
                    End If
                Case "" 'Data Object
                    Select Case PropertyName
                        Case "FreqData"
                            label = preFix & " Interferer Frequency Data"
                        Case "Note"
                            label = preFix & " Interferer Note"
                        Case Else
                            GoTo DefaultLabel
                    End Select
                Case Else
                    GoTo DefaultLabel
            End Select
            ' Every path that reaches this Return has assigned label, because each unmatched
            ' branch jumps past it with GoTo.
            Return label

' The default path returns an empty caption by assigning the function name and falling through to
' End Function.
DefaultLabel:
            UndoLabel = ""

        End Function

#End Region

#Region " PropertyGrid Event Handlers "

        ''' <summary>
        ''' Tests the descriptor against this instance's own sub-object field rather than
        ''' obj.Parent.Value, so the descriptor must describe that field's type. For PropertyGrid
        ''' descriptors, True means the value differs from its default.
        ''' </summary>
        Public Function ShouldSerializeValue(ByVal obj As GridItem) As Boolean

            If Not obj Is Nothing AndAlso Not obj.PropertyDescriptor Is Nothing Then
                Dim ComponentName As String = ""
                If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then ComponentName = obj.Parent.PropertyDescriptor.Name

                Select Case ComponentName
                    Case "Notice"
                        ' Passes the Notice field itself, so a grid item under a parent named
                        ' Notice is always judged against this interferer's Notice.
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Notice)
                    Case "Beam"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Beam)
                    Case "Group"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Group)
                    Case "Emiss"
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Emiss)
                    Case "" 'Data Object
                        Return obj.PropertyDescriptor.ShouldSerializeValue(Me)
                End Select

            End If

            ' Reached for a null item, a null descriptor or an unknown parent name; such items are
            ' reported as needing serialization.
            ShouldSerializeValue = True

        End Function

        ''' <summary>
        ''' Returns, as text, the value that ResetValue would restore. Sub-object properties defer
        ''' to that sub-object's own ResetValueString, and the two top-level properties format their
        ''' stored defaults. Unlike ShouldSerializeValue, this reads obj.PropertyDescriptor without
        ''' a check, so obj and its descriptor must not be null.
        ''' </summary>
        Public Function ResetValueString(ByVal obj As GridItem) As String

            Dim value As String
            Dim PropertyName As String
            PropertyName = obj.PropertyDescriptor.Name

            Dim ComponentName As String
            ComponentName = ""
            If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then ComponentName = obj.Parent.PropertyDescriptor.Name

            Select Case ComponentName
                Case "Notice"
                    value = Notice.ResetValueString(obj)
                Case "Beam"
                    value = Beam.ResetValueString(obj)
                Case "Group"
                    value = Group.ResetValueString(obj)
                Case "Emiss"
                    value = Emiss.ResetValueString(obj)
                Case "" 'Data Object
                    Select Case PropertyName
                        Case "FreqData"
                            ' FreqData's default is formatted with FrequencyConverter so the text
                            ' matches how frequencies are shown elsewhere through that converter.
                            value = (New FrequencyConverter).ConvertToString(FreqData_Default)
                        Case "Note"
                            ' Note_Default must be non-null here, because calling ToString on
                            ' Nothing throws.
                            value = Note_Default.ToString
                        Case Else
                            ' Any other top-level property has no known default text and returns
                            ' an empty string.
                            GoTo DefaultValue
                    End Select
                Case Else
                    GoTo DefaultValue
            End Select
            Return value

DefaultValue:
            ResetValueString = ""

        End Function

        ''' <summary>
        ''' Resets the property on the sub-object named by the parent item, or on the interferer
        ''' itself when the parent name is empty. An unrecognised parent name does nothing, with no
        ''' error.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As GridItem)

            Dim ComponentName As String = ""
            If Not obj.Parent Is Nothing AndAlso Not obj.Parent.PropertyDescriptor Is Nothing Then ComponentName = obj.Parent.PropertyDescriptor.Name

            Select Case ComponentName
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Group)
                Case "Emiss"
                    obj.PropertyDescriptor.ResetValue(Emiss)
                Case "" 'Data Object
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select

        End Sub

#End Region

#Region " Event Handlers "

        ''' <summary>
        ''' Subscribes to the current Notice instance. Calls to this and RemoveEventHandlers must be
        ''' paired on the same Notice object: adding twice makes the event fire twice, and replacing
        ''' Notice in between leaves the old subscription attached.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub

        ''' <summary>
        ''' Re-raises the move with Me as sender, so listeners receive the interferer rather than
        ''' the Notice that first raised it. Derived classes can override this to intercept the
        ''' event.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub

        ''' <summary>
        ''' Bridge handler that is hooked to Notice; it only forwards the Notice event's arguments
        ''' to OnMoveOrbitalPositionRoutine.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Deserialization constructor. Each key and type must match what GetObjectData writes, or
        ''' GetValue throws while the saved data is being read.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            Notice = CType(info.GetValue("1", GetType(gNoticeData)), gNoticeData)
            Beam = CType(info.GetValue("2", GetType(gBeamData)), gBeamData)
            Group = CType(info.GetValue("3", GetType(gGroupData)), gGroupData)
            Emiss = CType(info.GetValue("4", GetType(gEmissionData)), gEmissionData)
            FreqData = CType(info.GetValue("5", GetType(Frequencies)), Frequencies)
            FreqData_Default = CType(info.GetValue("5d", GetType(Frequencies)), Frequencies)
            Note = DirectCast(info.GetValue("6", GetType(String)), String)
            Note_Default = DirectCast(info.GetValue("6d", GetType(String)), String)
        End Sub

        ''' <summary>
        ''' Writes each field under a short key, and the defaults under the same key plus "d". The
        ''' defaults are kept because ResetValueString reads FreqData_Default and Note_Default.
        ''' Renaming a key breaks reading data that was saved earlier.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)
            info.AddValue("5", FreqData)
            info.AddValue("5d", FreqData_Default)
            info.AddValue("6", Note)
            info.AddValue("6d", Note_Default)
        End Sub

#End Region

        ''' <summary>
        ''' Calls UpdateView on any gUpdateView value before handing over its properties, so an
        ''' expanded grid node lists properties from freshly refreshed state.
        ''' </summary>
        Public Class modExpandableObjectConverter : Inherits ExpandableObjectConverter

            Public Overloads Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

                If TypeOf value Is gUpdateView Then CType(value, gUpdateView).UpdateView()

                Return MyBase.GetProperties(context, value, attributes)
            End Function

        End Class

        ''' <summary>
        ''' Shows only the first line of a multi-line note in the grid cell. For example, "Check
        ''' beam" &amp; CrLf &amp; "more" is shown as "Check beam". Lines are split on CrLf only, so
        ''' text that uses bare line feeds appears as one line.
        ''' </summary>
        Public Class NoteConverter : Inherits TypeConverter

            Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
                If destinationType Is GetType(System.String) AndAlso TypeOf value Is String Then

                    Dim lines As List(Of String) = Split(CType(value, String), ControlChars.NewLine).ToList

                    ' An empty first line, such as a note that starts with a line break, shows
                    ' "(none)" just as an empty note does, even if later lines hold text.
                    If lines Is Nothing OrElse lines.Count = 0 Then
                        Return "(none)"
                    ElseIf lines(0) = "" Then
                        Return "(none)"
                    End If

                    Return lines(0)

                End If

                ' Any value that is not a String, or any target type other than String, also gives
                ' "(none)" instead of deferring to the base converter.
                Return "(none)"
            End Function
        End Class

    End Class

    <Serializable()> Partial Public Class gResult

        ''' <summary>
        ''' The Result that every display object is built from. ReportVariables reads its unrounded
        ''' figures directly from here.
        ''' </summary>
        Public result As Result

#Region " C "

        Private _C As gC
        ''' <summary>
        ''' Read-only with an expandable converter, so the grid shows C as a node whose sub-values
        ''' can be viewed but not typed over.
        ''' </summary>
        <Category("Result"), DisplayName("C"), Description("C (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property C() As gC
            Get
                Return _C
            End Get
            Set(ByVal Value As gC)
                _C = Value
            End Set
        End Property

        <Serializable()> Partial Public Class gC
            ''' <summary>
            ''' Transmit EIRP of the wanted carrier, shown as a read-only expandable node inside C.
            ''' </summary>
            Private _TransmitEIRP As gEIRP
            <DisplayName("Transmit EIRP"), [ReadOnly](True), Description("Downlink EIRP (dBW)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property TransmitEIRP() As gEIRP
                Get
                    Return _TransmitEIRP
                End Get
                Set(ByVal Value As gEIRP)
                    _TransmitEIRP = Value
                End Set
            End Property
            ''' <summary>
            ''' Transmit EIRP density of the wanted carrier, paired with TransmitEIRP.
            ''' </summary>
            Private _TransmitEIRPd As gEIRPd
            <DisplayName("Transmit EIRPd"), [ReadOnly](True), Description("Downlink EIRP Density (dBW/Hz)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property TransmitEIRPd() As gEIRPd
                Get
                    Return _TransmitEIRPd
                End Get
                Set(ByVal Value As gEIRPd)
                    _TransmitEIRPd = Value
                End Set
            End Property

        End Class

#End Region

#Region " I "

        ''' <summary>
        ''' Interference-side counterpart of C. ReportVariables reads its EIRP, EIRP density, FSL
        ''' and receive gain entries.
        ''' </summary>
        Private _I As gI
        <Category("Result"), DisplayName("I"), Description("I (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property I() As gI
            Get
                Return _I
            End Get
            Set(ByVal Value As gI)
                _I = Value
            End Set
        End Property

#End Region

#Region " C/I "

        Private _CI As gCI
        <Category("Result"), DisplayName("C/I"), Description("C/I (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property CI() As gCI
            Get
                Return _CI
            End Get
            Set(ByVal Value As gCI)
                _CI = Value
            End Set
        End Property

#End Region

#Region " C/N "

        Private _CN As gCN
        <Category("Result"), DisplayName("C/N"), Description("C/N (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property CN() As gCN
            Get
                Return _CN
            End Get
            Set(ByVal Value As gCN)
                _CN = Value
            End Set
        End Property

#End Region

#Region " Margin "

        Private _Margin As gMargin
        <Category("Result"), DisplayName("Margin"), Description("Margin (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property Margin() As gMargin
            Get
                Return _Margin
            End Get
            Set(ByVal Value As gMargin)
                _Margin = Value
            End Set
        End Property

#End Region

#Region " Co/Io "

        Private _C0I0 As gC0I0
        <Category("Result"), DisplayName("Co/Io"), Description("Co/Io (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property C0I0() As gC0I0
            Get
                Return _C0I0
            End Get
            Set(ByVal Value As gC0I0)
                _C0I0 = Value
            End Set
        End Property

#End Region

#Region " C/(N+I) "

        Private _CNI As gCNI
        <Category("Result"), DisplayName("C/(N+I)"), Description("C/(N+I) (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property CNI() As gCNI
            Get
                Return _CNI
            End Get
            Set(ByVal Value As gCNI)
                _CNI = Value
            End Set
        End Property

#End Region

#Region " Co/(No+Io) "

        Private _C0N0I0 As gC0N0I0
        <Category("Result"), DisplayName("Co/(No+Io)"), Description("Co/(No+Io) (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property C0N0I0() As gC0N0I0
            Get
                Return _C0N0I0
            End Get
            Set(ByVal Value As gC0N0I0)
                _C0N0I0 = Value
            End Set
        End Property

#End Region

#Region "I/N"

        Private _INValue As gIN
        <Category("Result"), DisplayName("I/N"), Description("I/N (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property INValue() As gIN
            Get
                Return _INValue
            End Get
            Set(ByVal Value As gIN)
                _INValue = Value
            End Set
        End Property

#End Region

#Region " Io/No "

        Private _I0N0 As gI0N0
        <Category("Result"), DisplayName("Io/No"), Description("Io/No (dB)."), [ReadOnly](True), TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property I0N0() As gI0N0
            Get
                Return _I0N0
            End Get
            Set(ByVal Value As gI0N0)
                _I0N0 = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Builds every display object from the same Result. Only gC and gI receive freq, because
        ''' they hold the power and path entries; the ratio objects take the Result alone.
        ''' </summary>
        Public Sub New(ByVal _result As Result, ByVal freq As Single)

            result = _result
            C = New gC(result, freq)
            I = New gI(result, freq)
            CI = New gCI(result)
            CN = New gCN(result)
            Margin = New gMargin(result)
            C0I0 = New gC0I0(result)
            CNI = New gCNI(result)
            C0N0I0 = New gC0N0I0(result)
            INValue = New gIN(result)
            I0N0 = New gI0N0(result)

        End Sub

        ''' <summary>
        ''' Lists each quantity under two keys. The plain key holds a value rounded to two decimals,
        ''' or the display object's text, and the key ending in FULL holds the unrounded value. For
        ''' example, N = 3.14159 gives "3.14" and "3.14159". Math.Round rounds midpoints to even,
        ''' and ToString uses the current culture's decimal separator. Dictionary.Add throws on a
        ''' repeated key, so any new key must be unique.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)

            ReportVariables = New Dictionary(Of String, String)
            ReportVariables.Add("C", Me.C.ToString)
            ' Plain C comes from the display object's ToString, while CFULL comes from the Result
            ' itself, so the two strings can differ in format as well as in precision.
            ReportVariables.Add("CFULL", result.C.ToString)
            ReportVariables.Add("I", Me.I.ToString)
            ReportVariables.Add("IFULL", result.I.ToString)
            ReportVariables.Add("C0", Me.C.C0.ToString)
            ReportVariables.Add("C0FULL", result.C0.ToString)
            ReportVariables.Add("I0", Me.I.I0.ToString)
            ReportVariables.Add("I0FULL", result.I0.ToString)
            ReportVariables.Add("N", Math.Round(result.N, 2).ToString)
            ReportVariables.Add("NFULL", result.N.ToString)
            ReportVariables.Add("N0", Math.Round(result.N0, 2).ToString)
            ReportVariables.Add("N0FULL", result.N0.ToString)
            ReportVariables.Add("COVERNCALCULATED", Math.Round(result.CoverN_Calculated, 2).ToString)
            ReportVariables.Add("COVERNCALCULATEDFULL", result.CoverN_Calculated.ToString)
            ReportVariables.Add("C0OVERN0CALCULATED", Math.Round(result.C0overN0_Calculated, 2).ToString)
            ReportVariables.Add("C0OVERN0CALCULATEDFULL", result.C0overN0_Calculated.ToString)
            ReportVariables.Add("COVERNPLUSI", Math.Round(result.CoverNPlusI, 2).ToString)
            ReportVariables.Add("COVERNPLUSIFULL", result.CoverNPlusI.ToString)
            ReportVariables.Add("C0OVERN0PLUSI0", Math.Round(result.C0overN0PlusI0, 2).ToString)
            ReportVariables.Add("C0OVERN0PLUSI0FULL", result.C0overN0PlusI0.ToString)
            ReportVariables.Add("COVERN", Math.Round(result.CoverN, 2).ToString)
            ReportVariables.Add("COVERNFULL", result.CoverN.ToString)
            ReportVariables.Add("C0OVERN0", Math.Round(result.C0overN0, 2).ToString)
            ReportVariables.Add("C0OVERN0FULL", result.C0overN0.ToString)
            ReportVariables.Add("I0OVERN0BASIC", Math.Round(result.I0overN0_Basic, 2).ToString)
            ReportVariables.Add("I0OVERN0BASICFULL", result.I0overN0_Basic.ToString)
            ReportVariables.Add("I0OVERN0", Math.Round(result.I0overN0, 2).ToString)
            ReportVariables.Add("I0OVERN0FULL", result.I0overN0.ToString)
            ReportVariables.Add("DELTATOVERT", Math.Round(result.DToverT, 2).ToString)
            ReportVariables.Add("DELTATOVERTFULL", result.DToverT.ToString)
            ReportVariables.Add("IOVERNBASIC", Math.Round(result.IoverN_Basic, 2).ToString)
            ReportVariables.Add("IOVERNBASICFULL", result.IoverN_Basic.ToString)
            ReportVariables.Add("IOVERN", Math.Round(result.IoverN, 2).ToString)
            ReportVariables.Add("IOVERNFULL", result.IoverN.ToString)
            ReportVariables.Add("C0OVERI0BASIC", Math.Round(result.C0overI0_Basic, 2).ToString)
            ReportVariables.Add("C0OVERI0BASICFULL", result.C0overI0_Basic.ToString)
            ReportVariables.Add("C0OVERI0", Math.Round(result.C0overI0, 2).ToString)
            ReportVariables.Add("C0OVERI0FULL", result.C0overI0.ToString)
            ReportVariables.Add("COVERIBASIC", Math.Round(result.CoverI_Basic, 2).ToString)
            ReportVariables.Add("COVERIBASICFULL", result.CoverI_Basic.ToString)
            ReportVariables.Add("COVERI", Math.Round(result.CoverI, 2).ToString)
            ReportVariables.Add("COVERIFULL", result.CoverI.ToString)
            ReportVariables.Add("BWAFCALCULATED", Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString)
            ReportVariables.Add("BWAFCALCULATEDFULL", result.BandwidthAdjustmentFactor_Calculated.ToString)
            ' The BWAF value supplied as input is optional. When it is absent, both of its keys
            ' still exist and hold "(none)", so the set of keys stays the same either way.
            If result.BWAdjustmentFactor.HasValue Then
                ReportVariables.Add("BWAFPROVIDED", Math.Round(result.BWAdjustmentFactor.Value, 2).ToString)
                ReportVariables.Add("BWAFPROVIDEDFULL", result.BWAdjustmentFactor.Value.ToString)
            Else
                ReportVariables.Add("BWAFPROVIDED", "(none)")
                ReportVariables.Add("BWAFPROVIDEDFULL", "(none)")
            End If
            ReportVariables.Add("BWAF", Math.Round(result.BandwidthAdjustmentFactor, 2).ToString)
            ReportVariables.Add("BWAFFULL", result.BandwidthAdjustmentFactor.ToString)
            ReportVariables.Add("REQUIREDCICALCULATED", Math.Round(result.CIRequired_Calculated, 2).ToString)
            ReportVariables.Add("REQUIREDCICALCULATEDFULL", result.CIRequired_Calculated.ToString)
            ' The required C/I supplied as input follows the same rule: the keys are present in
            ' every case, and hold "(none)" when no value was supplied.
            If result.RequiredCI.HasValue Then
                ReportVariables.Add("REQUIREDCIPROVIDED", Math.Round(result.RequiredCI.Value, 2).ToString)
                ReportVariables.Add("REQUIREDCIPROVIDEDFULL", result.RequiredCI.Value.ToString)
            Else
                ReportVariables.Add("REQUIREDCIPROVIDED", "(none)")
                ReportVariables.Add("REQUIREDCIPROVIDEDFULL", "(none)")
            End If
            ReportVariables.Add("REQUIREDCI", Math.Round(result.CIRequired, 2).ToString)
            ReportVariables.Add("REQUIREDCIFULL", result.CIRequired.ToString)
            ReportVariables.Add("MARGIN", Math.Round(result.Margin, 2).ToString)
            ReportVariables.Add("MARGINFULL", result.Margin.ToString)
            ReportVariables.Add("VEIRP", Me.C.TransmitEIRP.ToString)
            ' EIRP in dB is power plus transmit gain. For example, vPower 10 dBW and vTransmitGain
            ' 30 dBi give a VEIRPFULL of "40".
            ReportVariables.Add("VEIRPFULL", (result.vPower + result.vTransmitGain).ToString)
            ReportVariables.Add("VEIRPD", Me.C.TransmitEIRPd.ToString)
            ' EIRP density is formed the same way, from power spectral density plus transmit gain.
            ReportVariables.Add("VEIRPDFULL", (result.vPSD + result.vTransmitGain).ToString)
            ReportVariables.Add("VPOWER", Math.Round(result.vPower, 2).ToString)
            ReportVariables.Add("VPOWERFULL", result.vPower.ToString)
            ReportVariables.Add("VPSD", Math.Round(result.vPSD, 2).ToString)
            ReportVariables.Add("VPSDFULL", result.vPSD.ToString)
            ReportVariables.Add("VTRANSMITGAIN", Math.Round(result.vTransmitGain, 2).ToString)
            ReportVariables.Add("VTRANSMITGAINFULL", result.vTransmitGain.ToString)
            ReportVariables.Add("VFSL", Me.C.FSL.ToString)
            ReportVariables.Add("VFSLFULL", result.vFSL.ToString)
            ' The path length is read through the FSL display object for the rounded text, but
            ' straight from the Result for the FULL value.
            ReportVariables.Add("VPATHLENGTH", Me.C.FSL.PathLength.ToString)
            ReportVariables.Add("VPATHLENGTHFULL", result.vPathLength.ToString)
            ReportVariables.Add("VRECEIVEGAIN", Me.C.ReceiveGain.ToString)
            ReportVariables.Add("VRECEIVEGAINFULL", result.vReceiveGain.ToString)
            ReportVariables.Add("IEIRP", Me.I.TransmitEIRP.ToString)
            ' Interfering EIRP uses the same power-plus-gain sum as the wanted carrier, using the
            ' interferer's i-prefixed fields.
            ReportVariables.Add("IEIRPFULL", (result.iPower + result.iTransmitGain).ToString)
            ReportVariables.Add("IEIRPD", Me.I.TransmitEIRPd.ToString)
            ReportVariables.Add("IEIRPDFULL", (result.iPSD + result.iTransmitGain).ToString)
            ReportVariables.Add("IPOWER", Math.Round(result.iPower, 2).ToString)
            ReportVariables.Add("IPOWERFULL", result.iPower.ToString)
            ReportVariables.Add("IPSD", Math.Round(result.iPSD, 2).ToString)
            ReportVariables.Add("IPSDFULL", result.iPSD.ToString)
            ReportVariables.Add("ITRANSMITGAIN", Math.Round(result.iTransmitGain, 2).ToString)
            ReportVariables.Add("ITRANSMITGAINFULL", result.iTransmitGain.ToString)
            ReportVariables.Add("IFSL", Me.I.FSL.ToString)
            ReportVariables.Add("IFSLFULL", result.iFSL.ToString)
            ReportVariables.Add("IPATHLENGTH", Me.I.FSL.PathLength.ToString)
            ReportVariables.Add("IPATHLENGTHFULL", result.iPathLength.ToString)
            ReportVariables.Add("IRECEIVEGAIN", Me.I.ReceiveGain.ToString)
            ReportVariables.Add("IRECEIVEGAINFULL", result.iReceiveGain.ToString)
            ReportVariables.Add("IRECEVIEOFFAXISANGLE", Me.I.ReceiveGain.OffAxisAngle)
            ReportVariables.Add("IRECEVIEOFFAXISANGLEFULL", result.ESOffAxisAngle.ToString)
            ' Converts k to decibels before rounding; for example, k = 100 gives "20". K has no
            ' FULL counterpart.
            ReportVariables.Add("K", Math.Round(10 * Math.Log10(result.k), 2).ToString)

            ' Additional isolation is written as 0 when absent rather than "(none)". It is not
            ' rounded and has no FULL key.
            If result.AdditionalIsolation.HasValue Then
                ReportVariables.Add("ADDITIONALISOLATION", result.AdditionalIsolation.Value.ToString)
            Else
                ReportVariables.Add("ADDITIONALISOLATION", (0).ToString)
            End If

        End Function

        ''' <summary>
        ''' Reports String as a convertible source type, on top of what the base converter allows,
        ''' and leaves the actual conversion to the base class. The ReadOnly attributes on the
        ''' result properties still prevent editing in the grid.
        ''' </summary>
        Public Class gExpandableObjectConverter : Inherits ExpandableObjectConverter

            Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
                If sourceType Is GetType(System.String) Then Return True

                Return MyBase.CanConvertFrom(context, sourceType)
            End Function
        End Class

    End Class

End Class
