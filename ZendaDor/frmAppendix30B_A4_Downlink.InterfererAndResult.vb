' Gives the downlink form's nested interferer-input class its event forwarding, its custom binary
' serialization under short keys and two property-grid type converters. It also defines gResult, a
' read-only, grid-bindable view of one downlink calculation result. gResult's constructor keeps a
' cloned Result and splits the source into a gC breakdown built from its v-prefixed fields and a
' gI breakdown built from its i-prefixed fields, each value rounded to two decimals.
' ReportVariables then publishes both the rounded grid values and the unrounded values held in the
' clone under paired keys, so a report can show either form.
Imports ZendaDor.Coordination.Data
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data.gNoticeData
Imports ZendaDor.Coordination.Data.Convert
Imports ZendaDor.Coordination.Appendix30B_Annex4
Imports System.ComponentModel
Imports System.IO
Imports ZendaDor.EnumExtender
Imports System.Web.UI

Partial Public Class frmAppendix30B_A4_Downlink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataInterferer
        Implements Runtime.Serialization.ISerializable

#Region "Events"
        ' Raised when the orbital position is to be moved.

        ''' <summary>
        ''' Invokes the MoveOrbitalPositionRoutine event.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(e As MoveEventArgs)
            ' Overridable so a derived class can act before or instead of raising; RaiseEvent does
            ' nothing when no handler is attached.
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub

        ''' <summary>
        ''' Forwards a move request by raising the MoveOrbitalPositionRoutine event.
        ''' </summary>
        Private Sub MoveOrbitalPositionRoutineLocal(sender As Object, e As MoveEventArgs)
            ' Event handler that re-raises the move request with Me as sender, so subscribers see
            ' this object and the original sender is dropped.
            OnMoveOrbitalPositionRoutine(e)
        End Sub
#End Region

        ''' <summary>
        ''' Serialization constructor used by the formatter when deserializing; every key read here
        ''' must match a key written in GetObjectData, and GetValue throws if a key is absent from
        ''' the stream.
        ''' </summary>
        Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            Notice = info.GetValue("1", GetType(gNoticeData))
            Beam = info.GetValue("2", GetType(gBeamData))
            Group = info.GetValue("3", GetType(gGroupData))
            Emiss = info.GetValue("4", GetType(gEmissionData))
            FreqData = info.GetValue("5", GetType(ZendaDor.Frequencies))
            FreqData_Default = info.GetValue("5d", GetType(ZendaDor.Frequencies))
            Note = info.GetValue("6", GetType(String))
            Note_Default = info.GetValue("6d", GetType(String))
        End Sub

        ''' <summary>
        ''' Writes the eight values under short keys, storing each default copy under the same key
        ''' with a "d" suffix so current and default values both survive a round trip; a new field
        ''' has to be added here and in the serialization constructor under the same key.
        ''' </summary>
        Public Overridable Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Notice)
            info.AddValue("2", Beam)
            info.AddValue("3", Group)
            info.AddValue("4", Emiss)
            info.AddValue("5", FreqData)
            info.AddValue("5d", FreqData_Default)
            info.AddValue("6", Note)
            info.AddValue("6d", Note_Default)

        End Sub

#Region "TypeConverter: modExpandableObjectConverter"
        ''' <summary>
        '''     Provides an expandable type converter that refreshes <see cref="gUpdateView"/>
        '''     objects before their properties are listed.
        ''' </summary>
        Public Class modExpandableObjectConverter : Inherits ExpandableObjectConverter

            ''' <summary>
            ''' Parameterless constructor so the TypeConverter attribute can create the converter by
            ''' reflection.
            ''' </summary>
            Public Sub New()

            End Sub

            Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection
                ' Refreshes a gUpdateView object before its properties are listed, so an expanded
                ' grid row shows current values; other values are passed to the base unchanged.
                If TypeOf value Is gUpdateView Then CType(value, gUpdateView).UpdateView()
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class

#End Region

#Region "Note Type Converter"

        ''' <summary>
        '''     Provides a type converter to convert <see Cref="Note"/> fields to and from other
        '''     representations.
        ''' </summary>
        Public Class NoteConverter : Inherits TypeConverter

            ''' <summary>
            '''     Converts the given object (the note) to the property editor's display format.
            ''' </summary>
            ''' <param name="context">
            '''     An <see cref="ITypeDescriptorContext" /> that provides a format context. You
            '''     can use this object to get more information about the environment this
            '''     converter is being invoked from.
            ''' </param>
            '''  <param name="culture">The <see cref="System.Globalization.CultureInfo"/></param>
            '''  <param name="value">The <see cref="Object" /> to convert.</param>
            '''  <param name="destinationType">The <see cref="Type"/></param>
            ''' <returns>The first line of the note, or "(none)".</returns>
            Public Overloads Overrides Function ConvertTo(
                ByVal context As System.ComponentModel.ITypeDescriptorContext,
                ByVal culture As System.Globalization.CultureInfo,
                ByVal value As Object,
                ByVal destinationType As System.Type) _
                As Object

                ' Only a String value converted to String is handled; any other value or
                ' destination type, including Nothing, is shown as "(none)".
                If destinationType Is GetType(String) AndAlso TypeOf value Is String Then
                    ' Splits on CRLF only, so "First" & vbCrLf & "Second" shows as "First", while
                    ' a note separated by bare line feeds stays one line.
                    Dim strings = Split(CStr(value), vbCrLf).ToList

                    ' An empty note splits into a single empty element, which the next check turns
                    ' into "(none)".
                    If strings Is Nothing OrElse strings.Count = 0 Then Return "(none)"
                    ' A note whose first line is blank shows "(none)" even when later lines hold
                    ' text.
                    If strings(0) = "" Then Return "(none)"

                    Return strings(0)
                End If

                Return "(none)"
            End Function '' ConvertTo

        End Class

#End Region

    End Class

    ''' <summary>
    ''' Class to store a result.
    ''' </summary>
    ''' <remarks>Used in the resultGrid.DataSource.</remarks>
    <Serializable>
    Public Class gResult

        ''' <summary>
        ''' C
        ''' </summary>
        <Category("Result")>
        <DisplayName("C")>
        <Description("C")>
        <[ReadOnly](True)>
        <TypeConverter(GetType(gExpandableObjectConverter))>
        Public Property C As gC

        ''' <summary>
        ''' I
        ''' </summary>
        <Category("Result")>
        <DisplayName("I")>
        <Description("I")>
        <[ReadOnly](True)>
        <TypeConverter(GetType(gExpandableObjectConverter))>
        Public Property I As gI

        ''' <summary>
        ''' CI
        ''' </summary>
        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("C/I")>
        <Description("C/I")>
        Public Property CI As Single

        ''' <summary>
        ''' CN
        ''' </summary>
        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("C/N")>
        <Description("C/N calculated.")>
        Public Property CN As Single

        ''' <summary>
        ''' Accepted CI
        ''' </summary>
        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("Accepted C/I")>
        <Description("Previously accepted C/I value")>
        Public Property AcceptedCI As Single?

        ''' <summary>
        ''' Reference CI
        ''' </summary>
        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("Reference C/I")>
        <Description("Reference C/I")>
        Public Property ReferenceValue As Single    ' Kept because some reports use it.

        ''' <summary>
        ''' Degradation
        ''' </summary>
        <Category("Result")>
        <[ReadOnly](True)>
        <DisplayName("Degradation")>
        <Description("Degradation")>
        Public Property Degradation As Single

        ''' <summary>
        ''' Unrounded copy of the source result; ReportVariables reads its "FULL" values from here.
        ''' Being a field rather than a property, the grid does not list it.
        ''' </summary>
        Public result As Result

        Public Sub New()

        End Sub

        Public Sub New(obj As Result, freq As Single)
            ' The stored result is whatever obj.Clone returns, while every rounded member below is
            ' computed from obj itself.
            Me.result = obj.Clone

            Me.C = New gC(obj, freq)
            Me.I = New gI(obj, freq)
            ' Rounded to two decimals for display; for example, 23.4567 becomes 23.46.
            Me.CI = Math.Round(obj.CoverI, 2)
            ' With no accepted value, AcceptedCI stays Nothing, so the grid cell is blank and its
            ' report entry is an empty string.
            If obj.CIAccepted.HasValue Then Me.AcceptedCI = Math.Round(obj.CIAccepted.Value, 2)
            ' Reference value and degradation come from lookup functions on ResultDownlink applied
            ' to the source result, not from stored fields.
            Me.ReferenceValue = Math.Round(ResultDownlink.ReferenceValueLookup(obj), 2)
            ' Copies the accepted C/I onto the clone explicitly, so the clone matches the source
            ' whatever Clone does with that value.
            Me.result.CIAccepted = obj.CIAccepted
            Me.Degradation = Math.Round(ResultDownlink.DegradationLookup(obj), 2)
            Me.CN = Math.Round(obj.CoverN, 2)

        End Sub

        ''' <summary>
        ''' Each bare key holds the two-decimal value shown in the grid, and its "FULL" twin holds
        ''' the unrounded value from the clone. For example, vPSD -40.123 and vTransmitGain 30.456
        ''' give VEIRPD "-9.66" (rounded parts -40.12 + 30.46) but VEIRPDFULL about -9.667. K is the
        ''' constant Result.k expressed in decibels (10·log10) and rounded to two decimals.
        ''' DEGRADATIONFULL is computed again from the clone.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim res As New Dictionary(Of String, String) From {
                {"C", Me.C.ToString},
                {"CFULL", Me.result.C.ToString},
                {"I", Me.I.ToString},
                {"IFULL", Me.result.I.ToString},
                {"VEIRPD", Me.C.TransmitEIRPd.ToString},
                {"VEIRPDFULL", (Me.result.vPSD + result.vTransmitGain).ToString}, 'current
                {"VPSD", Me.result.vPSD.ToString},
                {"VTRANSMITGAIN", Me.C.TransmitEIRPd.TransmitGain.ToString},
                {"VTRANSMITGAINFULL", Me.result.vTransmitGain.ToString},
                {"VFSL", Me.C.FSL.ToString},
                {"VFSLFULL", Me.result.vFSL.ToString},
                {"VPATHLENGTH", Me.C.FSL.PathLength.ToString},
                {"VPATHLENGTHFULL", Me.result.vPathLength.ToString},
                {"VRECEIVEGAIN", Me.C.ReceiveGain.ToString},
                {"VRECEIVEGAINFULL", Me.result.vReceiveGain.ToString},
                {"IEIRPD", Me.I.TransmitEIRPd.ToString},
                {"IEIRPDFULL", (Me.result.iPSD + result.iTransmitGain).ToString},
                {"IPSD", Me.result.iPSD.ToString},
                {"ITRANSMITGAIN", Me.I.TransmitEIRPd.TransmitGain.ToString},
                {"ITRANSMITGAINFULL", Me.result.iTransmitGain.ToString},
                {"IFSL", Me.I.FSL.ToString},
                {"IFSLFULL", Me.result.iFSL.ToString},
                {"IPATHLENGTH", Me.I.FSL.PathLength.ToString},
                {"IPATHLENGTHFULL", Me.result.iPathLength.ToString},
                {"IRECEIVEGAIN", Me.I.ReceiveGain.ToString},
                {"IRECEIVEGAINFULL", Me.result.iReceiveGain.ToString},
                {"CI", Me.CI.ToString},
                {"CIFULL", Me.result.CoverI.ToString},
                {"ACCEPTEDCI", Me.AcceptedCI.ToString},
                {"REFERENCECI", Me.ReferenceValue.ToString},
                {"DEGRADATION", Me.Degradation.ToString},
                {"DEGRADATIONFULL", ResultDownlink.DegradationLookup(Me.result).ToString},
                {"CN", Me.CN.ToString},
                {"CNFULL", Me.result.CoverN.ToString},
                {"TOPOANGLE", Me.I.ReceiveGain.TopocentricAngle},
                {"TOPOANGLEFULL", Me.result.topoAngle.ToString},
                {"K", Math.Round(10 * Math.Log10(Coordination.Appendix30B_Annex4.Result.k), 2).ToString}
                }
            ' Callers receive a new dictionary on each call, so changing it does not affect this
            ' result.
            Return res
        End Function

        ''' <summary>
        '''     Provides a type converter to convert specific Type to System.String 
        ''' </summary>
        Public Class gExpandableObjectConverter : Inherits ExpandableObjectConverter
            ''' <summary>
            ''' Parameterless constructor so the TypeConverter attributes can create this converter
            ''' by reflection.
            ''' </summary>
            Public Sub New()

            End Sub

            ''' <summary>
            ''' Reports String as a supported source type; every other source type is decided by the
            ''' base converter.
            ''' </summary>
            Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
                If sourceType Is GetType(String) Then
                    Return True
                Else
                    Return MyBase.CanConvertFrom(context, sourceType)
                End If
            End Function
        End Class

        ''' <summary>
        ''' Breakdown of the C term, filled only from the result's v-prefixed fields, with each
        ''' component a read-only expandable row in the grid.
        ''' </summary>
        <Serializable>
        Public Class gC

            ''' <summary>
            ''' Downlink EIRP Density (dBW/Hz)
            ''' </summary>
            <DisplayName("Transmit EIRPd")> <[ReadOnly](True)> <Description("Downlink EIRP Density (dBW/Hz).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property TransmitEIRPd As dEIRPd

            ''' <summary>
            ''' Its own nested type, separate from gI.dEIRPd even though both have the same shape.
            ''' </summary>
            <Serializable>
            Public Class dEIRPd
                Public Sub New()

                End Sub

                ''' <summary>
                ''' Downlink Transmit psd (dBW/Hz)
                ''' </summary>
                <DisplayName("Transmit PSD")> <[ReadOnly](True)> <Description("Downlink transmit psd (dBW/Hz).")>
                Public Property TransmitPSD As Single

                ''' <summary>
                ''' Downlink Transmit Gain (dBi)
                ''' </summary>
                <DisplayName("Transmit Gain")> <[ReadOnly](True)> <Description("Downlink Satellite Gain at Earth Station Location (dBi).")>
                Public Property TransmitGain As Single

                ''' <summary>
                ''' EIRP density is PSD plus transmit gain in dB, rounded again after summing; for
                ''' example, -40.12 + 30.46 shows as -9.66.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(TransmitPSD + TransmitGain, 2).ToString
                End Function

            End Class

            ''' <summary>
            ''' Earth station gain (dB)
            ''' </summary>
            <DisplayName("Receive Gain")>
            <[ReadOnly](True)>
            <Description("Earth station gain (dB).")>
            Public Property ReceiveGain As Single

            ''' <summary>
            ''' Free-Space Path Loss (dB)
            ''' </summary>
            <DisplayName("Free-Space Path Loss")> <[ReadOnly](True)> <Description("Free-Space Path Loss (dB).")> <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property FSL As dFSL

            ''' <summary>
            ''' Link budget in dB: transmit PSD plus transmit gain, minus free-space loss, plus
            ''' receive gain. For example, -40.12 + 30.46 - 205.5 + 60.2 gives -154.96. The sum is
            ''' not rounded again, so Single arithmetic can add trailing digits.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return (TransmitEIRPd.TransmitPSD + TransmitEIRPd.TransmitGain - Me.FSL.FSL + ReceiveGain).ToString
            End Function

            ''' <summary>
            ''' Every component is rounded to two decimals from the v-prefixed result fields, while
            ''' the frequency is stored exactly as the caller passes it.
            ''' </summary>
            Public Sub New(result As Result, freq As Single)
                Me.TransmitEIRPd = New dEIRPd
                Me.TransmitEIRPd.TransmitPSD = Math.Round(result.vPSD, 2)
                Me.TransmitEIRPd.TransmitGain = Math.Round(result.vTransmitGain, 2)

                ''FSL
                Me.FSL = New dFSL
                Me.FSL.PathLength = Math.Round(result.vPathLength, 2)
                Me.FSL.Frequency = freq
                ' FSL is a plain field, so the grid shows it only as the collapsed row text
                ' through dFSL.ToString, while expanding the row lists path length and frequency.
                Me.FSL.FSL = Math.Round(result.vFSL, 2)
                Me.ReceiveGain = Math.Round(result.vReceiveGain, 2)
            End Sub

            ''' <summary>
            ''' Loss row whose displayed text is the loss value; its expandable children are path
            ''' length and frequency.
            ''' </summary>
            <Serializable>
            Public Class dFSL
                ''' <summary>
                ''' Path Length (km)
                ''' </summary>
                <DisplayName("Path Length")> <[ReadOnly](True)> <Description("Path Length (km).")>
                Public Property PathLength As Single

                ''' <summary>
                ''' Frequency (MHz)
                ''' </summary>
                <DisplayName("Frequency")> <[ReadOnly](True)> <Description("Frequency (MHz).")>
                Public Property Frequency As Single

                ''' <summary>
                ''' Free-space path loss (dB).
                ''' </summary>
                Public FSL As Single

                ''' <summary>
                ''' Supplies the text shown on the collapsed free-space loss row.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Me.FSL.ToString
                End Function

            End Class
        End Class
        <Serializable>
        Public Class gI

            ''' <summary>
            ''' Downlink EIRP Density (dBW/Hz)
            ''' </summary>
            <DisplayName("Transmit EIRPd")> <[ReadOnly](True)> <Description("Downlink EIRP Density (dBW/Hz).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property TransmitEIRPd As dEIRPd

            ''' <summary>
            ''' Off-Axis Earth Station Gain (dB)
            ''' </summary>
            <DisplayName("Receive Gain")> <[ReadOnly](True)> <Description("Off-Axis Earth Station Gain (dB).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property ReceiveGain As dReceiveGain


            ''' <summary>
            ''' Free-Space Path Loss (dB)
            ''' </summary>
            <DisplayName("Free-Space Path Loss")> <[ReadOnly](True)> <Description("Free-Space Path Loss (dB).")> <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property FSL As dFSL

            Public Overrides Function ToString() As String
                ' Same dB sum as gC.ToString, taking the receive gain from the plain receiveGain
                ' field of the wrapper.
                Return (TransmitEIRPd.TransmitPSD + TransmitEIRPd.TransmitGain - Me.FSL.FSL + ReceiveGain.receiveGain).ToString
            End Function

            ''' <summary>
            ''' Every component is rounded to two decimals from the i-prefixed result fields; the
            ''' frequency is stored unrounded.
            ''' </summary>
            Public Sub New(result As Result, freq As Single)
                Me.TransmitEIRPd = New dEIRPd
                Me.TransmitEIRPd.TransmitPSD = Math.Round(result.iPSD, 2)
                Me.TransmitEIRPd.TransmitGain = Math.Round(result.iTransmitGain, 2)

                ''FSL
                Me.FSL = New dFSL
                Me.FSL.PathLength = Math.Round(result.iPathLength, 2)
                Me.FSL.Frequency = freq
                Me.FSL.FSL = Math.Round(result.iFSL, 2)

                Me.ReceiveGain = New dReceiveGain
                Me.ReceiveGain.receiveGain = Math.Round(result.iReceiveGain, 2)
                ' The angle is stored as text, formatted with the current culture after rounding,
                ' and ReportVariables passes it on unchanged as TOPOANGLE.
                Me.ReceiveGain.TopocentricAngle = Math.Round(result.topoAngle, 2).ToString
            End Sub

            ''' <summary>
            ''' Its own nested type, separate from gC.dEIRPd even though both have the same shape.
            ''' </summary>
            <Serializable>
            Public Class dEIRPd
                Public Sub New()

                End Sub

                ''' <summary>
                ''' Downlink Transmit psd (dBW/Hz)
                ''' </summary>
                <DisplayName("Transmit PSD")> <[ReadOnly](True)> <Description("Downlink transmit psd (dBW/Hz).")>
                Public Property TransmitPSD As Single

                ''' <summary>
                ''' Downlink Transmit Gain (dBi)
                ''' </summary>
                <DisplayName("Transmit Gain")> <[ReadOnly](True)> <Description("Downlink Satellite Gain at Earth Station Location.")>
                Public Property TransmitGain As Single

                ''' <summary>
                ''' Rounds PSD plus gain to two decimals, as gC.dEIRPd does.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(TransmitPSD + TransmitGain, 2).ToString
                End Function

            End Class

            ''' <summary>
            ''' The collapsed row shows the gain through ToString, and expanding it lists only the
            ''' off-axis angle, because the gain is a field.
            ''' </summary>
            <Serializable>
            Public Class dReceiveGain
                ''' <summary>
                ''' Off-Axis Angle/Topo Angle (deg)
                ''' </summary>
                <DisplayName("Off-Axis Angle")> <[ReadOnly](True)> <Description("Off-Axis Angle/Topocentric Angle (deg).")>
                Public Property TopocentricAngle As String
                ''' <summary>
                ''' Plain field, so it is hidden from the grid and appears only as the row text.
                ''' </summary>
                Public receiveGain As Single
                ''' <summary>
                ''' Unrounded display of the gain value, which the constructor has already rounded
                ''' to two decimals.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return receiveGain.ToString
                End Function
            End Class

            ''' <summary>
            ''' Loss row whose displayed text is the loss value; its expandable children are path
            ''' length and frequency.
            ''' </summary>
            <Serializable>
            Public Class dFSL
                ''' <summary>
                ''' Path Length (km)
                ''' </summary>
                <DisplayName("Path Length")> <[ReadOnly](True)> <Description("Path Length (km).")>
                Public Property PathLength As Single

                ''' <summary>
                ''' Frequency (MHz)
                ''' </summary>
                <DisplayName("Frequency")> <[ReadOnly](True)> <Description("Frequency (MHz).")>
                Public Property Frequency As Single

                ''' <summary>
                ''' Free-space path loss (dB).
                ''' </summary>
                Public FSL As Single

                ''' <summary>
                ''' Supplies the text shown on the collapsed free-space loss row.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Me.FSL.ToString
                End Function

            End Class
        End Class
    End Class
End Class
