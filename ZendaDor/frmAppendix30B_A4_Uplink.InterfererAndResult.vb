' Supports showing an uplink interference case in a property grid. gInputDataInterferer picks
' which nested data object (Notice, Beam, Group, Emiss, ES) a grid reset applies to, using the
' parent row's descriptor name. It also passes Notice's move event on as its own and stores its
' fields under short serialization keys. gResult copies a computed Result into read-only nested
' objects (gC for the wanted path, gI for the interfering path), with values rounded to two
' decimals for display. It also builds a report dictionary that pairs each rounded value with its
' full-precision value. The Notice subscription exists only between AddEventHandlers and
' RemoveEventHandlers, and it is bound to whichever Notice object is assigned at each call.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Partial Public Class frmAppendix30B_A4_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataInterferer
        Implements ISerializable

#Region "Settings"

#End Region

#Region "ResetValue"
        ''' <summary>
        ''' Returns the default value as text for a grid row. The parent row's descriptor name
        ''' decides which object answers. A row with no parent, or whose parent has no descriptor,
        ''' counts as top-level.
        ''' </summary>
        Public Function ResetValueString(obj As GridItem) As String


            Dim PropertyName As String = obj.PropertyDescriptor.Name
            Dim ParentName As String = ""
            If obj.Parent IsNot Nothing Then
                If obj.Parent.PropertyDescriptor IsNot Nothing Then
                    ParentName = obj.Parent.PropertyDescriptor.Name
                End If

            End If

            Select Case ParentName
                Case "Notice"
                    ' Child rows are delegated whole: the nested object gets the same GridItem and
                    ' reads its own property name from it.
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
                    Select Case PropertyName
                        Case "FreqData"
                            ' The default frequency is formatted through FrequencyConverter rather
                            ' than ToString, so it uses the same converter type that handles
                            ' frequency text elsewhere.
                            Return (New Coordination.Data.FrequencyConverter).ConvertToString(FreqData_Default)
                        Case "Note"
                            ' A Nothing default note is shown as an empty string, not Nothing.
                            Return If(Note_Default, "")
                    End Select
            End Select

            ' Unknown parent names, and top-level properties other than FreqData and Note, fall
            ' through to an empty string.
            Return ""

        End Function

        ''' <summary>
        ''' Resets a grid row by calling its descriptor's ResetValue on the instance that owns the
        ''' property. That is the nested object for child rows and Me for top-level rows. A parent
        ''' name not listed here leaves the value unchanged.
        ''' </summary>
        Public Sub ResetValue(obj As GridItem)

            ' Despite its name, this variable holds the parent row's descriptor name, as
            ' ParentName does in ResetValueString.
            Dim PropertyName As String = ""
            If obj.Parent IsNot Nothing Then
                If obj.Parent.PropertyDescriptor IsNot Nothing Then
                    PropertyName = obj.Parent.PropertyDescriptor.Name
                End If

            End If

            Select Case PropertyName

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

#End Region

#Region "Notice.MoveOrbitalPositionRoutine"

        ''' <summary>
        ''' Each call adds another delegate to the current Notice, so calling it twice makes the
        ''' event fire twice. It must run after Notice is assigned, and again after Notice is
        ''' replaced or after deserialization.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf Me.MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Removes one subscription from the Notice that is assigned now. If Notice was swapped
        ''' since AddEventHandlers, the old object keeps its handler.
        ''' </summary>
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf Me.MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Raises the event with Me as sender, so listeners see the interferer rather than the
        ''' Notice that started the move. Derived classes can override this to intercept it.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(e As Coordination.Data.gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        ''' <summary>
        ''' Relays Notice's event unchanged except for the sender.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(sender As Object, e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub
#End Region

#Region "Deserialize/Serialize"

        ''' <summary>
        ''' The deserialization constructor reads the same keys GetObjectData writes; keys ending in
        ''' "d" hold the default values. SerializationInfo.GetValue throws if a key is missing, so
        ''' data written without one of these keys cannot be loaded. No event handlers are attached
        ''' here.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            Me.Notice = CType(info.GetValue("1", GetType(Coordination.Data.gNoticeData)), Coordination.Data.gNoticeData)
            Me.Beam = CType(info.GetValue("2", GetType(Coordination.Data.gBeamData)), Coordination.Data.gBeamData)
            Me.Group = CType(info.GetValue("3", GetType(Coordination.Data.gGroupData)), Coordination.Data.gGroupData)
            Me.Emiss = CType(info.GetValue("4", GetType(Coordination.Data.gEmissionData)), Coordination.Data.gEmissionData)
            Me.ES = CType(info.GetValue("5", GetType(Coordination.Data.gAssociatedEarthStationData)), Coordination.Data.gAssociatedEarthStationData)
            Me.FreqData = CType(info.GetValue("6", GetType(Frequencies)), Frequencies)
            Me.FreqData_Default = CType(info.GetValue("6d", GetType(Frequencies)), Frequencies)
            Me.Note = CStr(info.GetValue("7", GetType(String)))
            Me.Note_Default = CStr(info.GetValue("7d", GetType(String)))
        End Sub

        ''' <summary>
        ''' Any field added here needs a matching key read in the constructor above, or its value is
        ''' lost on load.
        ''' </summary>
        Public Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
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

#Region "ExpandableObjectConverter"

        ''' <summary>
        ''' Before listing child properties, asks any gUpdateView value to refresh itself. That way
        ''' every property request by the grid sees state updated first; other values use plain
        ''' expandable behaviour.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As [Object], attributes As Attribute()) As PropertyDescriptorCollection

                If TypeOf value Is Coordination.Data.gUpdateView Then
                    CType(value, Coordination.Data.gUpdateView).UpdateView()
                End If

                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

#End Region


#Region "Notice Converter"
        ''' <summary>
        ''' Shows only the first line of a note, split on vbNewLine (CR LF). For example, "Line A"
        ''' CR LF "Line B" displays as "Line A". A note whose first line is empty shows "(none)"
        ''' even if later lines have text. A note separated only by LF stays one line.
        ''' </summary>
        Public Class NoteConverter
            Inherits TypeConverter

            Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object

                ' Both conditions must hold: a Nothing value fails the TypeOf test, and any
                ' destination type other than String also ends at the "(none)" fallback below.
                If destinationType Is GetType(String) AndAlso TypeOf (value) Is String Then
                    Dim AllNotes As List(Of String) = Split(CType(value, String), vbNewLine).ToList
                    If AllNotes Is Nothing OrElse AllNotes.Count = 0 Then Return "(none)"
                    If AllNotes(0) = "" Then Return "(none)"
                    Return AllNotes(0)
                End If

                Return "(none)"
            End Function

        End Class
#End Region


    End Class

    ''' <summary>
    ''' A display wrapper for one Result: every shown value is read-only and rounded to two
    ''' decimals. The full-precision data is kept in result for reporting.
    ''' </summary>
    <Serializable()>
    Public Class gResult

        ''' <summary>
        ''' A clone of the source Result. ReportVariables reads the unrounded "FULL" values from it.
        ''' </summary>
        Public result As Coordination.Appendix30B_Annex4.Result

        <Category("Result")>
        <DisplayName("C")>
        <Description("C")>
        <[ReadOnly](True)>
        <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
        Public Property C() As gC

        <Category("Result")>
        <DisplayName("I")>
        <Description("I")>
        <[ReadOnly](True)>
        <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
        Public Property I() As gI

        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("C/I")>
        <Description("C/I")>
        Public Property CI() As Single

        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("C/N")>
        <Description("C/N calculated.")>
        Public Property CN() As Single

        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("Accepted C/I")>
        <Description("Previously accepted C/I value")>
        Public Property AcceptedCI() As Single?

        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("Reference C/I")>
        <Description("Reference C/I")>
        Public Property ReferenceValue() As Single

        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("Degradation")>
        <Description("Degradation")>
        Public Property Degradation() As Single

        Public Sub New()

        End Sub

        Public Sub New(obj As Coordination.Appendix30B_Annex4.Result, freq As Single)

            result = obj.Clone()

            C = New gC(obj, freq)
            I = New gI(obj, freq)
            CI = System.Math.Round(obj.CoverI, 2)

            ' "Is Nothing = False" means the source has an accepted C/I value.
            If obj.CIAccepted Is Nothing = False Then
                AcceptedCI = System.Math.Round(CSng(obj.CIAccepted), 2)
            End If

            ReferenceValue = System.Math.Round(Coordination.Appendix30B_Annex4.ResultUplink.ReferenceValueLookup(obj), 2)
            ' Sets the clone's accepted C/I to the source's value explicitly, so it matches obj
            ' whatever Clone copies.
            result.CIAccepted = obj.CIAccepted
            Degradation = System.Math.Round(Coordination.Appendix30B_Annex4.ResultUplink.DegradationLookup(obj), 2)

            CN = System.Math.Round(obj.CoverN, 2)

        End Sub

        ''' <summary>
        ''' Builds the report variables. Each plain key holds the rounded display value and its
        ''' "FULL" partner the unrounded value from the clone. For example, vPSD -50.123 and
        ''' vTransmitGain 60.456 give VEIRPD "10.34" (from -50.12 + 60.46) but VEIRPDFULL "10.333".
        ''' Dictionary.Add throws on a repeated key, so new keys must be unique.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)

            Dim list As New Dictionary(Of String, String)

            list.Add("C", Me.C.ToString)
            list.Add("CFULL", Me.result.C.ToString)
            list.Add("I", Me.I.ToString)
            list.Add("IFULL", Me.result.I.ToString)
            list.Add("VEIRPD", Me.C.TransmitEIRPd.ToString)
            list.Add("VEIRPDFULL", (Me.result.vPSD + Me.result.vTransmitGain).ToString)
            list.Add("VPSD", Me.result.vPSD.ToString)
            list.Add("VTRANSMITGAIN", Me.C.TransmitEIRPd.TransmitGain.ToString)
            list.Add("VTRANSMITGAINFULL", Me.result.vTransmitGain.ToString)
            list.Add("VFSL", Me.C.FSL.ToString)
            list.Add("VFSLFULL", Me.result.vFSL.ToString)
            list.Add("VPATHLENGTH", Me.C.FSL.PathLength.ToString)
            list.Add("VPATHLENGTHFULL", Me.result.vPathLength.ToString)
            list.Add("VRECEIVEGAIN", Me.C.ReceiveGain.ToString)
            list.Add("VRECEIVEGAINFULL", Me.result.vReceiveGain.ToString)

            list.Add("IEIRPD", Me.I.TransmitEIRPd.ToString)
            list.Add("IEIRPDFULL", (Me.result.iPSD + Me.result.iTransmitGain).ToString)
            list.Add("IPSD", Me.result.iPSD.ToString)
            list.Add("ITRANSMITGAIN", Me.I.TransmitEIRPd.TransmitGain.ToString)
            list.Add("ITRANSMITGAINFULL", Me.result.iTransmitGain.ToString)
            list.Add("IFSL", Me.I.FSL.ToString)
            list.Add("IFSLFULL", Me.result.iFSL.ToString)
            list.Add("IPATHLENGTH", Me.I.FSL.PathLength.ToString)
            list.Add("IPATHLENGTHFULL", Me.result.iPathLength.ToString)
            list.Add("IRECEIVEGAIN", Me.I.ReceiveGain.ToString)
            list.Add("IRECEIVEGAINFULL", Me.result.iReceiveGain.ToString)

            list.Add("CI", Me.CI.ToString)
            list.Add("CIFULL", Me.result.CoverI.ToString)
            list.Add("ACCEPTEDCI", Me.AcceptedCI.ToString)
            list.Add("REFERENCECI", Me.ReferenceValue.ToString)
            list.Add("DEGRADATION", Me.Degradation.ToString)
            list.Add("DEGRADATIONFULL", Coordination.Appendix30B_Annex4.ResultUplink.DegradationLookup(Me.result).ToString)
            list.Add("CN", Me.CN.ToString)
            list.Add("CNFULL", Me.result.CoverN.ToString)
            ' The topocentric angle is already a string, made from the rounded angle when gI was
            ' built.
            list.Add("TOPOANGLE", Me.I.TransmitEIRPd.TransmitGain.TopocentricAngle)
            list.Add("TOPOANGLEFULL", Me.result.topoAngle.ToString)

            ' Reports the Result.k constant in decibels, 10·log10(k), rounded to two decimals.
            list.Add("K", System.Math.Round(10 * System.Math.Log10(Coordination.Appendix30B_Annex4.Result.k), 2).ToString)
            Return list

        End Function

        ''' <summary>
        ''' An expandable converter that also reports strings as a source type it can convert from.
        ''' ConvertFrom itself is left to the base class.
        ''' </summary>
        Public Class gExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean

                If sourceType Is GetType(String) Then Return True

                Return MyBase.CanConvertFrom(context, sourceType)
            End Function
        End Class

        ''' <summary>
        ''' Carrier path. Its level in dB is PSD plus transmit gain, minus path loss, plus receive
        ''' gain. For example, -60 + 50 - 200 + 30 gives -180.
        ''' </summary>
        <Serializable()>
        Public Class gC

            <DisplayName("Transmit EIRPd")>
            <[ReadOnly](True)>
            <Description("Uplink EIRP Density (dBW/Hz).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property TransmitEIRPd() As dEIRPd

            <DisplayName("Receive Gain")>
            <[ReadOnly](True)>
            <Description("Uplink Satellite Beam Gain at Earth Station Location (dBi).")>
            Public Property ReceiveGain() As Single

            <DisplayName("Free-Space Path Loss")>
            <[ReadOnly](True)>
            <Description("Free-Space Path Loss (dB).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property FSL() As dFSL

            ''' <summary>
            ''' Adds already rounded parts without rounding the sum, so floating-point error can
            ''' show more than two decimals.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return (TransmitEIRPd.TransmitPSD + TransmitEIRPd.TransmitGain - FSL.FSL + ReceiveGain).ToString
            End Function

            Public Sub New(result As Coordination.Appendix30B_Annex4.Result, freq As Single)
                TransmitEIRPd = New dEIRPd
                TransmitEIRPd.TransmitPSD = System.Math.Round(result.vPSD, 2)
                TransmitEIRPd.TransmitGain = System.Math.Round(result.vTransmitGain, 2)
                FSL = New dFSL
                FSL.PathLength = System.Math.Round(result.vPathLength, 2)
                FSL.Frequency = freq
                FSL.FSL = System.Math.Round(result.vFSL, 2)
                ReceiveGain = System.Math.Round(result.vReceiveGain, 2)
            End Sub

            ''' <summary>
            ''' Uplink EIRP density block. Its ToString rounds PSD plus gain to two decimals.
            ''' </summary>
            <Serializable()>
            Public Class dEIRPd

                Public Sub New()

                End Sub

                <DisplayName("Transmit PSD")>
                <[ReadOnly](True)>
                <Description("Uplink Transmit PSD (dBW/Hz).")>
                Public Property TransmitPSD() As Single

                <DisplayName("Transmit Gain")>
                <[ReadOnly](True)>
                <Description("Uplink Earth Station Gain (dB).")>
                Public Property TransmitGain() As Single

                Public Overrides Function ToString() As String
                    Return System.Math.Round(TransmitPSD + TransmitGain, 2).ToString
                End Function
            End Class

            <Serializable()>
            Public Class dFSL

                ''' <summary>
                ''' A public field, not a property, so the grid lists no row for it. The value
                ''' appears only as the block's text through ToString.
                ''' </summary>
                Public FSL As Single

                Public Sub New()

                End Sub

                <DisplayName("Path Length")>
                <[ReadOnly](True)>
                <Description("Path Length (km).")>
                Public Property PathLength() As Single

                <DisplayName("Frequency")>
                <[ReadOnly](True)>
                <Description("Frequency (MHz).")>
                Public Property Frequency() As Single

                Public Overrides Function ToString() As String
                    Return FSL.ToString
                End Function
            End Class
        End Class

        ''' <summary>
        ''' Interference path. It has the same sum as gC, but its transmit gain is a nested object
        ''' carrying the off-axis (topocentric) angle.
        ''' </summary>
        <Serializable()>
        Public Class gI

            <DisplayName("Transmit EIRPd")>
            <[ReadOnly](True)>
            <Description("Uplink EIRP Density (dBW/Hz).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property TransmitEIRPd() As dEIRPd

            <DisplayName("Receive Gain")>
            <[ReadOnly](True)>
            <Description("Downlink Satellite Gain at Earth Station Location.")>
            Public Property ReceiveGain() As Single

            <DisplayName("Free-Space Path Loss")>
            <[ReadOnly](True)>
            <Description("Free-Space Path Loss (dB).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property FSL() As dFSL

            Public Overrides Function ToString() As String
                ' Reads the gain from the nested object's field; the property itself is the
                ' object, not a number.
                Return (TransmitEIRPd.TransmitPSD + TransmitEIRPd.TransmitGain.transmitGain - FSL.FSL + ReceiveGain).ToString
            End Function

            Public Sub New(result As Coordination.Appendix30B_Annex4.Result, freq As Single)
                TransmitEIRPd = New dEIRPd
                TransmitEIRPd.TransmitPSD = System.Math.Round(result.iPSD, 2)
                ' The nested gain object must exist before its field and angle are set, or the
                ' next line throws.
                TransmitEIRPd.TransmitGain = New dEIRPd.dTransmitGain
                TransmitEIRPd.TransmitGain.transmitGain = System.Math.Round(result.iTransmitGain, 2)
                ' The angle is stored as text, rounded to two decimals before formatting.
                TransmitEIRPd.TransmitGain.TopocentricAngle = System.Math.Round(result.topoAngle, 2).ToString
                FSL = New dFSL
                FSL.PathLength = System.Math.Round(result.iPathLength, 2)
                FSL.Frequency = freq
                FSL.FSL = System.Math.Round(result.iFSL, 2)
                ReceiveGain = System.Math.Round(result.iReceiveGain, 2)
            End Sub

            <Serializable()>
            Public Class dEIRPd

                Public Sub New()

                End Sub

                <DisplayName("Transmit PSD")>
                <[ReadOnly](True)>
                <Description("Uplink Transmit PSD (dBW/Hz).")>
                Public Property TransmitPSD() As Single

                <DisplayName("Transmit Gain")>
                <[ReadOnly](True)>
                <Description("Off-Axis Earth Station Gain (dB).")>
                <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
                Public Property TransmitGain() As dTransmitGain

                Public Overrides Function ToString() As String
                    ' Unlike the carrier block, this sum is not rounded again.
                    Return (TransmitPSD + TransmitGain.transmitGain).ToString
                End Function

                <Serializable()>
                Public Class dTransmitGain

                    ''' <summary>
                    ''' The gain value is a field, so the grid shows it only as the parent row's
                    ''' text, beside the angle row.
                    ''' </summary>
                    Public transmitGain As Single

                    Public Sub New()

                    End Sub

                    <DisplayName("Off-Axis Angle")>
                    <[ReadOnly](True)>
                    <Description("Off-Axis Angle/Topocentric Angle (deg).")>
                    Public Property TopocentricAngle() As String

                    Public Overrides Function ToString() As String
                        Return transmitGain.ToString
                    End Function
                End Class
            End Class

            ''' <summary>
            ''' The same layout as the carrier path's loss block: path length and frequency are
            ''' rows, and the loss is text only.
            ''' </summary>
            <Serializable()>
            Public Class dFSL

                Public FSL As Single

                Public Sub New()

                End Sub

                <DisplayName("Path Length")>
                <[ReadOnly](True)>
                <Description("Path Length (km).")>
                Public Property PathLength() As Single

                <DisplayName("Frequency")>
                <[ReadOnly](True)>
                <Description("Frequency (MHz).")>
                Public Property Frequency() As Single

                Public Overrides Function ToString() As String
                    Return FSL.ToString
                End Function
            End Class
        End Class
    End Class

End Class
