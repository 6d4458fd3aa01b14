' Lets the form's property grid show, reset and save interferer input data, and turns a C/I
' calculation result into read-only grid objects and report text. gInputDataInterferer picks the
' sub-object that owns a grid row (Notice, Beam, Group or Emiss) by the parent row's name, or
' falls back to itself. It saves its eight fields under short keys and re-raises Notice's
' orbital-position move event as its own. gResult wraps one Coordination.CI.Result in display
' objects rounded to two decimals, and ReportVariables flattens the same result into rounded and
' full-precision strings. AddEventHandlers must run once Notice is set; RemoveEventHandlers must
' run before Notice is replaced.
Option Strict Off

Imports System.ComponentModel

Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gInputDataInterferer
        Implements Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Returns the default value of a grid row as text. The parent row's name decides which
        ''' sub-object answers, so a row "X" under "Beam" goes to Beam.ResetValueString. Top-level
        ''' rows match on their own name: FreqData and Note come from their stored defaults. Any
        ''' other name, or any unknown parent, gives "".
        ''' </summary>
        Public Function ResetValueString(ByVal obj As System.Windows.Forms.GridItem) As String

            ' The row passed in must carry a PropertyDescriptor; if it is Nothing, this line
            ' throws NullReferenceException.
            Dim objName As String = obj.PropertyDescriptor.Name

            Dim parent As String = ""
            ' The parent stays "" when there is no parent or the parent has no descriptor, as with
            ' a category row. That is how top-level properties reach the "" case below.
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then parent = obj.Parent.PropertyDescriptor.Name

            Select Case parent
                Case "Notice"
                    Return Notice.ResetValueString(obj)
                Case "Beam"
                    Return Beam.ResetValueString(obj)
                Case "Group"
                    Return Group.ResetValueString(obj)
                Case "Emiss"
                    Return Emiss.ResetValueString(obj)
                Case ""
                    Select Case objName

                        Case "FreqData"
                            ' The default Frequencies value is turned into text by a new
                            ' FrequencyConverter instead of its own ToString.
                            Return (New Coordination.Data.FrequencyConverter).ConvertToString(FreqData_Default)
                        Case "Note"
                            Return Note_Default.ToString
                        Case Else
                            Return ""
                    End Select
                Case Else
                    Return ""
            End Select


        End Function

        ''' <summary>
        ''' Resets a grid row by handing its descriptor the object that really owns the property. A
        ''' descriptor of a Beam property has to be reset against Beam, not Me. Unknown parent names
        ''' fall through and nothing is reset.
        ''' </summary>
        Public Sub ResetValue(ByVal obj As System.Windows.Forms.GridItem)
            Dim parent As String = ""
            If obj.Parent IsNot Nothing AndAlso obj.Parent.PropertyDescriptor IsNot Nothing Then parent = obj.Parent.PropertyDescriptor.Name

            Select Case parent
                Case "Notice"
                    obj.PropertyDescriptor.ResetValue(Notice)
                Case "Beam"
                    obj.PropertyDescriptor.ResetValue(Beam)
                Case "Group"
                    obj.PropertyDescriptor.ResetValue(Group)
                Case "Emiss"
                    obj.PropertyDescriptor.ResetValue(Emiss)
                Case ""
                    obj.PropertyDescriptor.ResetValue(Me)
            End Select

        End Sub

        ''' <summary>
        ''' Subscribes to the Notice instance held right now; neither the deserialization
        ''' constructor nor these methods run on their own. Call RemoveEventHandlers with the same
        ''' Notice before replacing it, or the old instance keeps forwarding.
        ''' </summary>
        Public Sub AddEventHandlers()
            AddHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        Public Sub RemoveEventHandlers()
            RemoveHandler Notice.MoveOrbitalPositionRoutine, AddressOf MoveOrbitalPositionRoutineLocal
        End Sub
        ''' <summary>
        ''' Re-raises with Me as sender, so listeners see the interferer data instead of Notice; the
        ''' event args pass through unchanged.
        ''' </summary>
        Protected Overridable Sub OnMoveOrbitalPositionRoutine(ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            RaiseEvent MoveOrbitalPositionRoutine(Me, e)
        End Sub
        Private Sub MoveOrbitalPositionRoutineLocal(ByVal sender As Object, ByVal e As Coordination.Data.gNoticeData.MoveEventArgs)
            OnMoveOrbitalPositionRoutine(e)
        End Sub

        ''' <summary>
        ''' Deserialization constructor; its keys must match GetObjectData exactly, and a missing
        ''' key makes GetValue throw. GetValue returns Object, and Option Strict Off lets it be
        ''' assigned to the typed fields without casts. No event handlers are attached here.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Notice = info.GetValue("1", GetType(Coordination.Data.gNoticeData))
            Beam = info.GetValue("2", GetType(Coordination.Data.gBeamData))
            Group = info.GetValue("3", GetType(Coordination.Data.gGroupData))
            Emiss = info.GetValue("4", GetType(Coordination.Data.gEmissionData))
            FreqData = info.GetValue("5", GetType(Frequencies))
            FreqData_Default = info.GetValue("5d", GetType(Frequencies))
            Note = info.GetValue("6", GetType(String))
            Note_Default = info.GetValue("6d", GetType(String))
        End Sub
        ''' <summary>
        ''' Writes the current values and their defaults, so ResetValue and ResetValueString still
        ''' work after a reload. Renaming a key stops earlier saved data from loading.
        ''' </summary>
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("1", Me.Notice)
            info.AddValue("2", Me.Beam)
            info.AddValue("3", Me.Group)
            info.AddValue("4", Me.Emiss)
            info.AddValue("5", Me.FreqData)
            info.AddValue("5d", Me.FreqData_Default)
            info.AddValue("6", Me.Note)
            info.AddValue("6d", Me.Note_Default)
        End Sub


        ''' <summary>
        ''' Before listing child properties, asks any gUpdateView value to refresh itself, so an
        ''' expanded row shows current values. Other values are listed unchanged.
        ''' </summary>
        Public Class modExpandableObjectConverter
            Inherits Global.System.ComponentModel.ExpandableObjectConverter
            Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
                If TypeOf (value) Is Coordination.Data.gUpdateView Then
                    DirectCast(value, Coordination.Data.gUpdateView).UpdateView()
                End If
                Return MyBase.GetProperties(context, value, attributes)
            End Function
        End Class
        ''' <summary>
        ''' Shows only the first line of a multi-line note as the grid cell text.
        ''' </summary>
        Public Class NoteConverter
            Inherits TypeConverter

            Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
                Dim firstVal As String
                If destinationType Is GetType(String) AndAlso TypeOf (value) Is String Then

                    ' Split on vbCrLf only, so lines separated by a bare LF stay one entry. An
                    ' empty note gives a single empty element, which the next line turns into
                    ' "(none)".
                    Dim list As Generic.List(Of String) = Split(value, vbCrLf).ToList

                    ' Only the first line counts: "A" & vbCrLf & "B" shows "A", while "" & vbCrLf
                    ' & "B" shows "(none)" even though a later line has text.
                    If list Is Nothing OrElse list.Count = 0 Then firstVal = "(none)" Else If list(0) = "" Then firstVal = "(none)" Else firstVal = list(0)

                Else
                    ' Non-string values, or a target other than String, also show "(none)".
                    firstVal = "(none)"
                End If
                Return firstVal
            End Function


        End Class

    End Class


    <Serializable()> Partial Public Class gResult
        ''' <summary>
        ''' Every result property is read-only, sits in the "Result" category and expands through
        ''' gExpandableObjectConverter. All of them are filled once, in the constructor.
        ''' </summary>
        <Category("Result")> _
        <DisplayName("C")> _
        <Description("C (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property C As gC

        <Category("Result")> _
        <DisplayName("I")> _
        <Description("I (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property I As gI

        <Category("Result")> _
        <DisplayName("C/I")> _
        <Description("C/I (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property CI As gCI

        <Category("Result")> _
        <DisplayName("C/N")> _
        <Description("C/N (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property CN As gCN

        <Category("Result")> _
        <DisplayName("Margin")> _
        <Description("Margin (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property Margin As gMargin

        <Category("Result")> _
        <DisplayName("Co/Io")> _
        <Description("Co/Io (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property C0I0 As gC0I0

        <Category("Result")> _
        <DisplayName("C/(N+I)")> _
        <Description("C/(N+I) (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property CNI As gCNI

        <Category("Result")> _
        <DisplayName("Co/(No+Io)")> _
        <Description("Co/(No+Io) (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property C0N0I0 As gC0N0I0

        <Category("Result")> _
        <DisplayName("I/N")> _
        <Description("I/N (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property INValue As gIN

        <Category("Result")> _
        <DisplayName("Io/No")> _
        <Description("Io/No (dB).")> _
        <[ReadOnly](True)> _
        <TypeConverter(GetType(gExpandableObjectConverter))> _
        Public Property I0N0 As gI0N0


        ''' <summary>
        ''' Public so ReportVariables can read unrounded values. The wrappers mostly store rounded
        ''' strings made at construction, so later changes to this Result do not show in those
        ''' strings.
        ''' </summary>
        Public result As ZendaDor.Coordination.CI.Result
        ''' <summary>
        ''' freq is passed only to gC and gI, which build free-space path loss objects; the other
        ''' wrappers need only the result.
        ''' </summary>
        Public Sub New(ByVal _result As Coordination.CI.Result, ByVal freq As Single)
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
        ''' Builds the placeholder map for reports. Most quantities appear twice: the bare key
        ''' rounded to two decimals, and a FULL key with the unrounded ToString. For example, CoverI
        ''' = 12.3456 gives "COVERI" = "12.35" and "COVERIFULL" = "12.3456". Dictionary.Add throws
        ''' on a repeated key, so new keys must be unique. Number text follows the current culture.
        ''' </summary>
        Public Function ReportVariables() As Generic.Dictionary(Of String, String)
            Dim temp As New Generic.Dictionary(Of String, String)
            ' Me.C.ToString is gC's rounded C string, already rounded in gC's constructor, so no
            ' Math.Round is needed.
            temp.Add("C", Me.C.ToString)
            temp.Add("CFULL", Me.result.C.ToString)
            temp.Add("I", Me.I.ToString)
            temp.Add("IFULL", Me.result.I.ToString)

            temp.Add("C0", C.C0.ToString)
            temp.Add("C0FULL", Me.result.C0.ToString)
            temp.Add("I0", I.I0.ToString)
            temp.Add("I0FULL", Me.result.I0.ToString)

            temp.Add("N", Math.Round(result.N, 2).ToString)
            temp.Add("NFULL", Me.result.N.ToString)
            temp.Add("N0", Math.Round(result.N0, 2).ToString)
            temp.Add("N0FULL", Me.result.N0.ToString)

            temp.Add("COVERNCALCULATED", Math.Round(result.CoverN_Calculated, 2).ToString)
            temp.Add("COVERNCALCULATEDFULL", Me.result.CoverN_Calculated.ToString)
            temp.Add("C0OVERN0CALCULATED", Math.Round(result.C0overN0_Calculated, 2).ToString)
            temp.Add("C0OVERN0CALCULATEDFULL", Me.result.C0overN0_Calculated.ToString)

            temp.Add("COVERNPLUSI", Math.Round(result.CoverNPlusI, 2).ToString)
            temp.Add("COVERNPLUSIFULL", Me.result.CoverNPlusI.ToString)

            temp.Add("C0OVERN0PLUSI0", Math.Round(result.C0overN0PlusI0, 2).ToString)
            temp.Add("C0OVERN0PLUSI0FULL", Me.result.C0overN0PlusI0.ToString)

            temp.Add("COVERN", Math.Round(result.CoverN, 2).ToString)
            temp.Add("COVERNFULL", Me.result.CoverN.ToString)

            temp.Add("C0OVERN0", Math.Round(result.C0overN0, 2).ToString)
            temp.Add("C0OVERN0FULL", Me.result.C0overN0.ToString)

            temp.Add("I0OVERN0BASIC", Math.Round(result.I0overN0_Basic, 2).ToString)
            temp.Add("I0OVERN0BASICFULL", Me.result.I0overN0_Basic.ToString)

            temp.Add("I0OVERN0", Math.Round(result.I0overN0, 2).ToString)
            temp.Add("I0OVERN0FULL", Me.result.I0overN0.ToString)

            temp.Add("DELTATOVERT", Math.Round(result.DToverT, 2).ToString)
            temp.Add("DELTATOVERTFULL", Me.result.DToverT.ToString)

            temp.Add("IOVERNBASIC", Math.Round(result.IoverN_Basic, 2).ToString)
            temp.Add("IOVERNBASICFULL", Me.result.IoverN_Basic.ToString)

            temp.Add("IOVERN", Math.Round(result.IoverN, 2).ToString)
            temp.Add("IOVERNFULL", Me.result.IoverN.ToString)

            temp.Add("C0OVERI0BASIC", Math.Round(result.C0overI0_Basic, 2).ToString)
            temp.Add("C0OVERI0BASICFULL", Me.result.C0overI0_Basic.ToString)

            temp.Add("C0OVERI0", Math.Round(result.C0overI0, 2).ToString)
            temp.Add("C0OVERI0FULL", Me.result.C0overI0.ToString)

            temp.Add("COVERIBASIC", Math.Round(result.CoverI_Basic, 2).ToString)
            temp.Add("COVERIBASICFULL", Me.result.CoverI_Basic.ToString)

            temp.Add("COVERI", Math.Round(result.CoverI, 2).ToString)
            temp.Add("COVERIFULL", Me.result.CoverI.ToString)

            temp.Add("BWAFCALCULATED", Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString)
            temp.Add("BWAFCALCULATEDFULL", Me.result.BandwidthAdjustmentFactor_Calculated.ToString)

            ' Provided values are optional; when absent, both keys still exist with "(none)", so
            ' templates always find them.
            If Me.result.BWAdjustmentFactor.HasValue = True Then
                temp.Add("BWAFPROVIDED", Math.Round(result.BWAdjustmentFactor.Value, 2).ToString)
                temp.Add("BWAFPROVIDEDFULL", Me.result.BWAdjustmentFactor.Value.ToString)
            Else
                temp.Add("BWAFPROVIDED", "(none)")
                temp.Add("BWAFPROVIDEDFULL", "(none)")
            End If

            temp.Add("BWAF", Math.Round(result.BandwidthAdjustmentFactor, 2).ToString)
            temp.Add("BWAFFULL", Me.result.BandwidthAdjustmentFactor.ToString)

            temp.Add("REQUIREDCICALCULATED", Math.Round(result.CIRequired_Calculated, 2).ToString)
            temp.Add("REQUIREDCICALCULATEDFULL", Me.result.CIRequired_Calculated.ToString)

            If Me.result.RequiredCI.HasValue = True Then
                temp.Add("REQUIREDCIPROVIDED", Math.Round(result.RequiredCI.Value, 2).ToString)
                temp.Add("REQUIREDCIPROVIDEDFULL", Me.result.RequiredCI.Value.ToString)
            Else
                temp.Add("REQUIREDCIPROVIDED", "(none)")
                temp.Add("REQUIREDCIPROVIDEDFULL", "(none)")
            End If
            temp.Add("REQUIREDCI", Math.Round(result.CIRequired, 2).ToString)
            temp.Add("REQUIREDCIFULL", Me.result.CIRequired.ToString)

            temp.Add("MARGIN", Math.Round(result.Margin, 2).ToString)
            temp.Add("MARGINFULL", Me.result.Margin.ToString)


            temp.Add("VEIRP", C.TransmitEIRP.ToString)
            ' EIRP is power plus transmit gain, both in dB. VEIRP gets the same sum rounded
            ' through gEIRP.ToString. The density pair uses vPSD instead of vPower.
            temp.Add("VEIRPFULL", (result.vPower + result.vTransmitGain).ToString)
            temp.Add("VEIRPD", C.TransmitEIRPd.ToString)
            temp.Add("VEIRPDFULL", (result.vPSD + result.vTransmitGain).ToString)
            temp.Add("VPOWER", Math.Round(result.vPower, 2).ToString)
            temp.Add("VPOWERFULL", result.vPower.ToString)
            temp.Add("VPSD", Math.Round(result.vPSD, 2).ToString)
            temp.Add("VPSDFULL", result.vPSD.ToString)
            temp.Add("VTRANSMITGAIN", Math.Round(result.vTransmitGain, 2).ToString)
            temp.Add("VTRANSMITGAINFULL", result.vTransmitGain.ToString)
            temp.Add("VFSL", C.FSL.ToString)

            temp.Add("VFSLFULL", result.vFSL.ToString)
            temp.Add("VPATHLENGTH", C.FSL.PathLength.ToString)
            temp.Add("VPATHLENGTHFULL", result.vPathLength.ToString)

            temp.Add("VRECEIVEGAIN", C.ReceiveGain.ToString)
            temp.Add("VRECEIVEGAINFULL", result.vReceiveGain.ToString)

            temp.Add("IEIRP", I.TransmitEIRP.ToString)
            temp.Add("IEIRPFULL", (result.iPower + result.iTransmitGain).ToString)
            temp.Add("IEIRPD", I.TransmitEIRPd.ToString)
            temp.Add("IEIRPDFULL", (result.iPSD + result.iTransmitGain).ToString)
            temp.Add("IPOWER", Math.Round(result.iPower, 2).ToString)
            temp.Add("IPOWERFULL", result.iPower.ToString)
            temp.Add("IPSD", Math.Round(result.iPSD, 2).ToString)
            temp.Add("IPSDFULL", result.iPSD.ToString)
            temp.Add("ITRANSMITGAIN", Math.Round(result.iTransmitGain, 2).ToString)
            temp.Add("ITRANSMITGAINFULL", result.iTransmitGain.ToString)
            temp.Add("IFSL", I.FSL.ToString)
            temp.Add("IFSLFULL", result.iFSL.ToString)
            temp.Add("IPATHLENGTH", I.FSL.PathLength.ToString)
            temp.Add("IPATHLENGTHFULL", result.iPathLength.ToString)

            temp.Add("IRECEIVEGAIN", I.ReceiveGain.ToString)
            temp.Add("IRECEIVEGAINFULL", result.iReceiveGain.ToString)
            ' Key spellings here are what templates must match letter for letter. OffAxisAngle is
            ' added without ToString, and Option Strict Off converts it to String.
            temp.Add("IRECEVIEOFFAXISANGLE", I.ReceiveGain.OffAxisAngle)
            temp.Add("IRECEVIEOFFAXISANGLEFULL", result.ESOffAxisAngle.ToString)

            ' k is reported only in dB and only rounded: k = 100 gives "20". A k of zero gives
            ' negative infinity, and a negative k gives NaN.
            temp.Add("K", Math.Round(10 * Math.Log10(result.k), 2).ToString)

            ' A missing isolation is reported as "0", not "(none)" as for the other optional
            ' values, and a present value is not rounded.
            If result.AdditionalIsolation.HasValue Then
                temp.Add("ADDITIONALISOLATION", result.AdditionalIsolation.Value.ToString)
            Else
                temp.Add("ADDITIONALISOLATION", 0.ToString)
            End If

            Return temp
        End Function

        ''' <summary>
        ''' Reports String as a supported source type, besides whatever the base
        ''' ExpandableObjectConverter accepts.
        ''' </summary>
        Public Class gExpandableObjectConverter
            Inherits ExpandableObjectConverter

            Public Overloads Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean

                If (sourceType Is GetType(String)) Then
                    Return True
                End If

                Return MyBase.CanConvertFrom(context, sourceType)

            End Function

        End Class

        <Serializable()>
        Partial Public Class gC
            <DisplayName("Transmit EIRP")> _
            <TypeConverter(GetType(gExpandableObjectConverter))> _
            <Description("Uplink EIRP (dBW).")> _
            <[ReadOnly](True)> _
            Public Property TransmitEIRP As gEIRP

            <DisplayName("Transmit EIRPd")> _
            <TypeConverter(GetType(gExpandableObjectConverter))> _
            <Description("Uplink EIRP Density (dBW/Hz).")> _
            <[ReadOnly](True)> _
            Public Property TransmitEIRPd As gEIRPd

            ''' <summary>
            ''' Stored as a pre-rounded string with no converter, so the grid shows it as plain text
            ''' and it cannot expand.
            ''' </summary>
            <DisplayName("Receive Gain")> _
            <Description("Satellite gain at victim earth station location (dBi).")> _
            <[ReadOnly](True)> _
            Public Property ReceiveGain As String

            <DisplayName("Free-Space Path Loss")> _
            <Description("Free-Space Path Loss (dB).")> _
            <[ReadOnly](True)> _
            <TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property FSL As gFSL

            <DisplayName("C")> _
            <Description("C (dB).")> _
            <[ReadOnly](True)> _
            Public Property C As String

            <DisplayName("Co")> _
            <Description("Co (dB).")> _
            <[ReadOnly](True)> _
            Public Property C0 As String

            ''' <summary>
            ''' Takes a snapshot of the victim-side values from res, rounded to two decimals. freq
            ''' is used only to build the path loss object.
            ''' </summary>
            Public Sub New(ByVal res As Coordination.CI.Result, ByVal freq As Single)
                TransmitEIRP = New gEIRP(res)
                TransmitEIRPd = New gEIRPd(res)
                ReceiveGain = Math.Round(res.vReceiveGain, 2).ToString
                FSL = New gFSL(res, freq)
                C = Math.Round(res.C, 2).ToString
                C0 = Math.Round(res.C0, 2).ToString
            End Sub

            ''' <summary>
            ''' The collapsed row text for gResult.C, and the "C" value in ReportVariables.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return C.ToString
            End Function

            ''' <summary>
            ''' Being Serializable, this class serializes its result field too, so
            ''' Coordination.CI.Result must itself be serializable for that to succeed.
            ''' </summary>
            <Serializable()>
            Public Class gEIRP
                <DisplayName("Transmit Power")> _
                <Description("Uplink transmit power (dBW).")> _
                <[ReadOnly](True)> _
                Public Property TransmitPower As String


                <DisplayName("Transmit Gain")> _
                <Description("Uplink Earth Station Gain (dB).")> _
                <[ReadOnly](True)> _
                Public Property TransmitGain As String

                ''' <summary>
                ''' Kept so ToString can sum the raw values. With power 10.004 and gain 49.004, the
                ''' rows show "10" and "49", but ToString rounds 59.008 to "59.01".
                ''' </summary>
                Private result As ZendaDor.Coordination.CI.Result
                Public Sub New(ByVal _result As Coordination.CI.Result)
                    result = _result
                    TransmitPower = Math.Round(result.vPower, 2).ToString
                    TransmitGain = Math.Round(result.vTransmitGain, 2).ToString
                End Sub


                Public Overrides Function ToString() As String
                    Return Math.Round(result.vPower + result.vTransmitGain, 2).ToString
                End Function

            End Class

            <Serializable()>
            Partial Public Class gEIRPd
                Private result As ZendaDor.Coordination.CI.Result
            End Class
        End Class


    End Class

End Class
