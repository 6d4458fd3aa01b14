' Wraps a computed uplink C/I result so it can be shown in a property grid and also flattened into
' a text report. The gResult constructor takes the result and a frequency and builds a nested
' display object for each quantity. Most of those objects store their figures as strings rounded
' to two decimals at construction time. Grid attributes mark each shown property read-only and
' route the nested objects through gExpandableObjectConverter, so each row collapses to its
' ToString text and expands into its parts. ReportVariables reads both the display objects and the
' raw result to produce uppercase keys, mostly as a rounded value paired with an unrounded FULL
' value.
Imports ZendaDor.Coordination


Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gResult

        ''' <summary>
        ''' Combined Co/(No+Io) row; the constructor assigns it, and the converter lets the grid
        ''' expand it. The ReadOnly attribute only blocks editing in the grid, while code can still
        ''' replace it through the public setter.
        ''' </summary>
        <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("Co/(No+Io)"), _
        System.ComponentModel.Description("Co/(No+Io) (dB)."), System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
        Public Property C0N0I0 As gC0N0I0
            Get
                Return _C0N0I0
            End Get
            Set(ByVal value As gC0N0I0)
                _C0N0I0 = value
            End Set
        End Property

        ''' <summary>
        ''' I/N row, named INValue so the property's name differs from the display objects' naming
        ''' used for I.
        ''' </summary>
        <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("I/N"), _
        System.ComponentModel.Description("I/N (dB)."), System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
        Public Property INValue As gIN
            Get
                Return _INValue
            End Get
            Set(ByVal value As gIN)
                _INValue = value
            End Set
        End Property

        ''' <summary>
        ''' Io/No row, assigned by the constructor from the same result as the other rows.
        ''' </summary>
        <System.ComponentModel.Category("Result"), System.ComponentModel.DisplayName("Io/No"), _
        System.ComponentModel.Description("Io/No (dB)."), System.ComponentModel.ReadOnly(True), _
        System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
        Public Property I0N0 As gI0N0
            Get
                Return _I0N0
            End Get
            Set(ByVal value As gI0N0)
                _I0N0 = value
            End Set
        End Property

        ''' <summary>
        ''' The result field must be set first, because every following line reads the field rather
        ''' than the parameter. freq is passed only to gC and gI, where it becomes the displayed
        ''' frequency of their path-loss rows; the other display objects take the result alone. All
        ''' display strings are fixed here, so they reflect the result's values at construction.
        ''' </summary>
        Sub New(ByVal _result As CI.Result, ByVal freq As Single)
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
        ''' Builds a new dictionary on each call. Each key is added exactly once, and both branches
        ''' of every HasValue test add the same keys, so Dictionary.Add, which throws on an existing
        ''' key, never sees a duplicate. Values come from ToString and so follow the current
        ''' culture's number format. Math.Round with two digits rounds exact midpoints to even.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)

            ' C, I, C0 and I0 reuse strings already rounded inside gC and gI, so these keys are
            ' not rounded again here.
            d.Add("C", C.ToString)
            d.Add("CFULL", result.C.ToString)
            d.Add("I", I.ToString)
            d.Add("IFULL", result.I.ToString)
            d.Add("C0", C.C0.ToString)
            d.Add("C0FULL", result.C0.ToString)
            d.Add("I0", I.I0.ToString)
            d.Add("I0FULL", result.I0.ToString)
            ' From here on, each plain key rounds to two decimals and its FULL partner takes the
            ' raw value. For example, an N of -128.4567 gives N as -128.46 and NFULL as -128.4567.
            d.Add("N", Math.Round(result.N, 2).ToString)
            d.Add("NFULL", result.N.ToString)
            d.Add("N0", Math.Round(result.N0, 2).ToString)
            d.Add("N0FULL", result.N0.ToString)
            d.Add("COVERNCALCULATED", Math.Round(result.CoverN_Calculated, 2).ToString)
            d.Add("COVERNCALCULATEDFULL", result.CoverN_Calculated.ToString)
            d.Add("C0OVERN0CALCULATED", Math.Round(result.C0overN0_Calculated, 2).ToString)
            d.Add("C0OVERN0CALCULATEDFULL", result.C0overN0_Calculated.ToString)
            d.Add("COVERNPLUSI", Math.Round(result.CoverNPlusI, 2).ToString)
            d.Add("COVERNPLUSIFULL", result.CoverNPlusI.ToString)
            d.Add("C0OVERN0PLUSI0", Math.Round(result.C0overN0PlusI0, 2).ToString)
            d.Add("C0OVERN0PLUSI0FULL", result.C0overN0PlusI0.ToString)
            d.Add("COVERN", Math.Round(result.CoverN, 2).ToString)
            d.Add("COVERNFULL", result.CoverN.ToString)
            d.Add("C0OVERN0", Math.Round(result.C0overN0, 2).ToString)
            d.Add("C0OVERN0FULL", result.C0overN0.ToString)
            d.Add("I0OVERN0BASIC", Math.Round(result.I0overN0_Basic, 2).ToString)
            d.Add("I0OVERN0BASICFULL", result.I0overN0_Basic.ToString)
            d.Add("I0OVERN0", Math.Round(result.I0overN0, 2).ToString)
            d.Add("I0OVERN0FULL", result.I0overN0.ToString)
            d.Add("DELTATOVERT", Math.Round(result.DToverT, 2).ToString)
            d.Add("DELTATOVERTFULL", result.DToverT.ToString)
            d.Add("IOVERNBASIC", Math.Round(result.IoverN_Basic, 2).ToString)
            d.Add("IOVERNBASICFULL", result.IoverN_Basic.ToString)
            d.Add("IOVERN", Math.Round(result.IoverN, 2).ToString)
            d.Add("IOVERNFULL", result.IoverN.ToString)
            d.Add("C0OVERI0BASIC", Math.Round(result.C0overI0_Basic, 2).ToString)
            d.Add("C0OVERI0BASICFULL", result.C0overI0_Basic.ToString)
            d.Add("C0OVERI0", Math.Round(result.C0overI0, 2).ToString)
            d.Add("C0OVERI0FULL", result.C0overI0.ToString)
            d.Add("COVERIBASIC", Math.Round(result.CoverI_Basic, 2).ToString)
            d.Add("COVERIBASICFULL", result.CoverI_Basic.ToString)
            d.Add("COVERI", Math.Round(result.CoverI, 2).ToString)
            d.Add("COVERIFULL", result.CoverI.ToString)
            d.Add("BWAFCALCULATED", Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString)
            d.Add("BWAFCALCULATEDFULL", result.BandwidthAdjustmentFactor_Calculated.ToString)
            ' When no factor was provided, both keys get the literal text (none) instead of being
            ' omitted, so the set of keys stays the same either way.
            If result.BWAdjustmentFactor.HasValue = True Then
                d.Add("BWAFPROVIDED", Math.Round(result.BWAdjustmentFactor.Value, 2).ToString)
                d.Add("BWAFPROVIDEDFULL", result.BWAdjustmentFactor.Value.ToString)
            Else
                d.Add("BWAFPROVIDED", "(none)")
                d.Add("BWAFPROVIDEDFULL", "(none)")
            End If
            ' BWAF takes the result's own BandwidthAdjustmentFactor. It is not derived here from
            ' the calculated and provided keys above.
            d.Add("BWAF", Math.Round(result.BandwidthAdjustmentFactor, 2).ToString)
            d.Add("BWAFFULL", result.BandwidthAdjustmentFactor.ToString)
            d.Add("REQUIREDCICALCULATED", Math.Round(result.CIRequired_Calculated, 2).ToString)
            d.Add("REQUIREDCICALCULATEDFULL", result.CIRequired_Calculated.ToString)
            ' Same pattern as the bandwidth factor: a missing required C/I still yields both keys,
            ' each holding (none).
            If result.RequiredCI.HasValue = True Then
                d.Add("REQUIREDCIPROVIDED", Math.Round(result.RequiredCI.Value, 2).ToString)
                d.Add("REQUIREDCIPROVIDEDFULL", result.RequiredCI.Value.ToString)
            Else
                d.Add("REQUIREDCIPROVIDED", "(none)")
                d.Add("REQUIREDCIPROVIDEDFULL", "(none)")
            End If
            d.Add("REQUIREDCI", Math.Round(result.CIRequired, 2).ToString)
            d.Add("REQUIREDCIFULL", result.CIRequired.ToString)
            d.Add("MARGIN", Math.Round(result.Margin, 2).ToString)
            d.Add("MARGINFULL", result.Margin.ToString)

            ' VEIRP uses gEIRP.ToString, which rounds the sum of power and gain instead of adding
            ' the two rounded parts. For example, a power of 10.004 and a gain of 20.004 show as
            ' 10 and 20, but VEIRP is 30.01 (from 30.008), and VEIRPFULL is the raw 30.008.
            d.Add("VEIRP", C.TransmitEIRP.ToString)
            d.Add("VEIRPFULL", (result.vPower + result.vTransmitGain).ToString)
            d.Add("VEIRPD", C.TransmitEIRPd.ToString)
            d.Add("VEIRPDFULL", (result.vPSD + result.vTransmitGain).ToString)

            d.Add("VPOWER", Math.Round(result.vPower, 2).ToString)
            ' VPOWERFULL, VPSDFULL and VTRANSMITGAINFULL receive the unrounded values of their
            ' plain keys.
            d.Add("VPOWERFULL", result.vPower.ToString)
            d.Add("VPSD", Math.Round(result.vPSD, 2).ToString)
            d.Add("VPSDFULL", result.vPSD.ToString)
            d.Add("VTRANSMITGAIN", Math.Round(result.vTransmitGain, 2).ToString)
            d.Add("VTRANSMITGAINFULL", result.vTransmitGain.ToString)

            ' VFSL goes through gFSL.ToString, which rounds vFSL. VPATHLENGTH reuses the
            ' PathLength string rounded at construction.
            d.Add("VFSL", C.FSL.ToString)
            d.Add("VFSLFULL", result.vFSL.ToString)
            d.Add("VPATHLENGTH", C.FSL.PathLength.ToString)
            d.Add("VPATHLENGTHFULL", result.vPathLength.ToString)
            d.Add("VRECEIVEGAIN", C.ReceiveGain.ToString)
            d.Add("VRECEIVEGAINFULL", result.vReceiveGain.ToString)

            d.Add("IEIRP", I.TransmitEIRP.ToString)
            d.Add("IEIRPFULL", (result.iPower + result.iTransmitGain).ToString)
            d.Add("IEIRPD", I.TransmitEIRPd.ToString)
            d.Add("IEIRPDFULL", (result.iPSD + result.iTransmitGain).ToString)

            d.Add("IPOWER", Math.Round(result.iPower, 2).ToString)
            ' IPOWERFULL, IPSDFULL and ITRANSMITGAINFULL receive the unrounded values of their
            ' plain keys.
            d.Add("IPOWERFULL", result.iPower.ToString)
            d.Add("IPSD", Math.Round(result.iPSD, 2).ToString)
            d.Add("IPSDFULL", result.iPSD.ToString)
            d.Add("ITRANSMITGAIN", Math.Round(result.iTransmitGain, 2).ToString)
            d.Add("ITRANSMITGAINFULL", result.iTransmitGain.ToString)

            d.Add("IFSL", I.FSL.ToString)
            d.Add("IFSLFULL", result.iFSL.ToString)
            d.Add("IPATHLENGTH", I.FSL.PathLength.ToString)
            d.Add("IPATHLENGTHFULL", result.iPathLength.ToString)
            ' gI stores iReceiveGain without rounding, so IRECEIVEGAIN and IRECEIVEGAINFULL carry
            ' the same digits.
            d.Add("IRECEIVEGAIN", I.ReceiveGain.ToString)
            d.Add("IRECEIVEGAINFULL", result.iReceiveGain.ToString)
            ' The angle string is the one rounded inside the gTransmitGain under I's EIRP, while
            ' the FULL key reads ESOffAxisAngle directly. Dictionary lookups use the exact key
            ' text, so readers must match this spelling.
            d.Add("IRECEVIEOFFAXISANGLE", I.TransmitEIRP.TransmitGain.OffAxisAngle)
            d.Add("IRECEVIEOFFAXISANGLEFULL", result.ESOffAxisAngle.ToString)

            ' K is converted to decibels before rounding. For example, k = 0.01 gives 10 × -2 =
            ' -20. A k of zero gives negative infinity, and a negative k gives NaN. K has no FULL
            ' partner.
            d.Add("K", Math.Round(10 * Math.Log10(result.k), 2).ToString)
            ' ADDITIONALISOLATION is written unrounded and falls back to 0 when no value is set.
            ' Unlike most keys, it has no FULL partner.
            If result.AdditionalIsolation.HasValue = True Then
                d.Add("ADDITIONALISOLATION", result.AdditionalIsolation.Value.ToString)
            Else
                d.Add("ADDITIONALISOLATION", 0.ToString)
            End If

            Return d
        End Function

        ''' <summary>
        ''' Converter attached to every nested row. Through ExpandableObjectConverter, the grid
        ''' lists the nested object's properties under the row and shows the object's ToString text
        ''' on the collapsed row.
        ''' </summary>
        Class gExpandableObjectConverter
            Inherits System.ComponentModel.ExpandableObjectConverter
            Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
                ' Reports strings as convertible sources, and defers every other type to the base
                ' converter. Editing is still prevented by the ReadOnly attributes on the
                ' properties.
                If (sourceType Is GetType([String])) Then
                    Return True
                End If
                Return MyBase.CanConvertFrom(context, sourceType)
            End Function
        End Class



        ''' <summary>
        ''' Wanted-signal side: transmit EIRP and EIRP density, satellite receive gain, free-space
        ''' path loss, and the resulting C and Co. Its collapsed row shows C.
        ''' </summary>
        <Serializable()> _
        Public Class gC
            'TRANSMIT
            <System.ComponentModel.DisplayName("Transmit EIRP"), System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.Description("Uplink EIRP (dBW)."), _
            System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
            Public Property TransmitEIRP As gEIRP

            ''' <summary>
            ''' Density counterpart of the EIRP row; it expands into PSD and gain.
            ''' </summary>
            <System.ComponentModel.DisplayName("Transmit EIRPd"), System.ComponentModel.ReadOnly(True), _
            System.ComponentModel.Description("Uplink EIRP Density (dBW/Hz)."), _
            System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
            Public Property TransmitEIRPd As gEIRPd

            'RECEIVE
            <System.ComponentModel.DisplayName("Receive Gain"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Satellite gain at victim earth station location (dBi).")> _
            Public Property ReceiveGain As String

            'FREE SPACE PATH LOSS
            <System.ComponentModel.DisplayName("Free-Space Path Loss"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Free-Space Path Loss (dB)."), _
            System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
            Public Property FSL As gFSL

            ''' <summary>
            ''' C and Co are stored as strings already rounded to two decimals, so they display as
            ''' text and cannot be recomputed from these properties.
            ''' </summary>
            <System.ComponentModel.DisplayName("C"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("C (dB).")> _
            Public Property C As String
            <System.ComponentModel.DisplayName("Co"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Co (dB).")> _
            Public Property C0 As String

            ''' <summary>
            ''' All fields are filled from res at construction, and freq is forwarded only to the
            ''' path-loss row.
            ''' </summary>
            Sub New(ByVal res As CI.Result, ByVal freq As Single)
                TransmitEIRP = New gEIRP(res)
                TransmitEIRPd = New gEIRPd(res)
                ReceiveGain = Math.Round(res.vReceiveGain, 2).ToString
                FSL = New gFSL(res, freq)
                C = Math.Round(res.C, 2).ToString
                C0 = Math.Round(res.C0, 2).ToString
            End Sub

            ''' <summary>
            ''' C is already a String, so this returns the rounded C text that the grid shows on the
            ''' collapsed row.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return C.ToString
            End Function

            ''' <summary>
            ''' Keeps the result so that ToString can compute the EIRP from the raw power and gain
            ''' each time it is called. The two properties, by contrast, are fixed strings set once
            ''' in the constructor.
            ''' </summary>
            <Serializable()> _
            Class gEIRP
                <System.ComponentModel.DisplayName("Transmit Power"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink transmit power (dBW).")> _
                Public Property TransmitPower As String
                <System.ComponentModel.DisplayName("Transmit Gain"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink Earth Station Gain (dB).")> _
                Public Property TransmitGain As String

                Dim result As CI.Result

                Sub New(ByVal _result As CI.Result)
                    result = _result
                    TransmitPower = Math.Round(result.vPower, 2).ToString
                    TransmitGain = Math.Round(result.vTransmitGain, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.vPower + result.vTransmitGain, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' Same shape as gEIRP, but uses vPSD. The collapsed text is PSD plus gain, in dBW/Hz.
            ''' </summary>
            <Serializable()> _
            Class gEIRPd
                <System.ComponentModel.DisplayName("Transmit PSD"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink transmit psd (dBW/Hz).")> _
                Public Property TransmitPSD As String
                <System.ComponentModel.DisplayName("Transmit Gain"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink Earth Station Gain (dB).")> _
                Public Property TransmitGain As String

                Dim result As CI.Result

                Sub New(ByVal _result As CI.Result)
                    result = _result
                    TransmitPSD = Math.Round(result.vPSD, 2).ToString
                    TransmitGain = Math.Round(result.vTransmitGain, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.vPSD + result.vTransmitGain, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' The collapsed row shows the path loss rounded from vFSL, and expands into path
            ''' length and frequency. The frequency comes from the constructor argument, not from
            ''' the result.
            ''' </summary>
            <Serializable()> _
            Class gFSL
                <System.ComponentModel.DisplayName("Path Length"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Path Length (km).")> _
                Public Property PathLength As String
                <System.ComponentModel.DisplayName("Frequency"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Frequency (MHz).")> _
                Public Property Frequency As String

                Dim result As CI.Result
                Sub New(ByVal _result As CI.Result, ByVal freq As Single)
                    result = _result
                    PathLength = Math.Round(result.vPathLength, 2).ToString
                    Me.Frequency = Math.Round(freq, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.vFSL, 2).ToString
                End Function
            End Class
        End Class

        <Serializable()> _
        Partial Public Class gI
            'TRANSMIT
            <System.ComponentModel.DisplayName("Transmit EIRP"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink EIRP (dBW)."), _
            System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
            Public Property TransmitEIRP As gEIRP
            ''' <summary>
            ''' Interferer EIRP density row. Its nested gEIRPd belongs to gI and is a different type
            ''' from gC's class of the same name.
            ''' </summary>
            <System.ComponentModel.DisplayName("Transmit EIRPd"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink EIRP Density (dBW/Hz)."), _
            System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
            Public Property TransmitEIRPd As gEIRPd

            'RECEIVE
            <System.ComponentModel.DisplayName("Receive Gain"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Victim Satellite gain at interfering earth station location (dBi).")> _
            Public Property ReceiveGain As String

            'FREE SPACE PATH LOSS
            <System.ComponentModel.DisplayName("Free-Space Path Loss"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Free-Space Path Loss (dB)."), _
            System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
            Public Property FSL As gFSL

            <System.ComponentModel.DisplayName("I"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("I (dB).")> _
            Public Property I As String
            <System.ComponentModel.DisplayName("Io"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Io (dB).")> _
            Public Property I0 As String

            ''' <summary>
            ''' Interfering side, mirroring gC but reading the i-prefixed values. The path-loss row
            ''' here is gI's own gFSL type.
            ''' </summary>
            Sub New(ByVal res As CI.Result, ByVal freq As Single)
                TransmitEIRP = New gEIRP(res)
                TransmitEIRPd = New gEIRPd(res)
                ' Stored without rounding, unlike gC's ReceiveGain, so the grid may show more
                ' decimals here.
                ReceiveGain = res.iReceiveGain.ToString
                FSL = New gFSL(res, freq)
                I = Math.Round(res.I, 2).ToString
                I0 = Math.Round(res.I0, 2).ToString

            End Sub

            Public Overrides Function ToString() As String
                Return I.ToString
            End Function

            ''' <summary>
            ''' Unlike gC.gEIRP, TransmitGain here is an expandable object. That lets the off-axis
            ''' angle appear beneath the gain.
            ''' </summary>
            <Serializable()> _
            Class gEIRP
                <System.ComponentModel.DisplayName("Transmit Power"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink transmit power (dBW).")> _
                Public Property TransmitPower As String
                <System.ComponentModel.DisplayName("Transmit Gain"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink Earth Station off-axis gain (dB)."), _
                System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
                Public Property TransmitGain As gTransmitGain

                Dim result As CI.Result
                Sub New(ByVal _result As CI.Result)
                    result = _result
                    TransmitPower = Math.Round(result.iPower, 2).ToString
                    ' gEIRP and gEIRPd each build their own gTransmitGain from the same result, so
                    ' the grid shows the gain and angle under both rows.
                    TransmitGain = New gTransmitGain(result)
                End Sub
                Public Overrides Function ToString() As String
                    ' Sums raw iPower and iTransmitGain before rounding, so the result can differ
                    ' in the last digit from adding the two displayed strings.
                    Return Math.Round(result.iPower + result.iTransmitGain, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' PSD counterpart of gI.gEIRP, sharing the expandable gain row.
            ''' </summary>
            <Serializable()> _
            Class gEIRPd
                <System.ComponentModel.DisplayName("Transmit PSD"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink transmit psd (dBW/Hz).")> _
                Public Property TransmitPSD As String
                <System.ComponentModel.DisplayName("Transmit Gain"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Uplink Earth Station off-axis gain (dB)."), _
                System.ComponentModel.TypeConverterAttribute(GetType(frmCI_Uplink.gResult.gExpandableObjectConverter))> _
                Public Property TransmitGain As gTransmitGain

                Dim result As CI.Result
                Sub New(ByVal _result As CI.Result)
                    result = _result
                    TransmitPSD = Math.Round(result.iPSD, 2).ToString
                    TransmitGain = New gTransmitGain(result)
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iPSD + result.iTransmitGain, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' The collapsed text is iTransmitGain rounded to two decimals, and the row expands
            ''' into the off-axis angle captured at construction. ToString reads the result on each
            ''' call, while OffAxisAngle stays fixed.
            ''' </summary>
            <Serializable()> _
            Class gTransmitGain
                <System.ComponentModel.DisplayName("Off-Axis Angle"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Off-Axis Angle/Topocentric Angle (deg).")> _
                Public Property OffAxisAngle As String

                Public result As CI.Result
                Sub New(ByVal _result As CI.Result)
                    result = _result
                    OffAxisAngle = Math.Round(result.ESOffAxisAngle, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iTransmitGain, 2).ToString
                End Function
            End Class
            <Serializable()> _
            Partial Class gFSL
                ''' <summary>
                ''' Path-length row of the interfering side. gI's constructor creates it from the
                ''' result and the frequency, as in gC.
                ''' </summary>
                <System.ComponentModel.DisplayName("Path Length"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Path Length (km).")> _
                Public Property PathLength As String
                Dim result As CI.Result
            End Class
        End Class

    End Class

End Class
