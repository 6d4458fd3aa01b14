' Builds the read-only, display-ready view of a downlink C/I result. Each nested class takes a
' CI.Result in its constructor, rounds selected members to two decimals and stores them as text
' properties. The DisplayName, ReadOnly and Description attributes label those properties for a
' property grid. Properties marked with gExpandableObjectConverter appear as expandable rows: the
' collapsed text is the nested object's ToString, usually the headline figure, and the expanded
' children show its inputs. Child values are fixed when the object is built, but most ToString
' overrides read the stored result each time they run, so changing that result afterwards would
' make a row and its children disagree.
Imports System.ComponentModel
Imports ZendaDor.Coordination

Partial Public Class frmCI_Downlink
    Inherits frmDock
    Implements frmDockInterface

    Partial Public Class gResult
        Partial Public Class gC
            ''' <summary>
            ''' Unlike the interference side, receive gain here is a flat text value with no
            ''' expandable breakdown.
            ''' </summary>
            <DisplayName("Receive Gain"), [ReadOnly](True), Description("Earth station gain (dB).")> _
            Public Property ReceiveGain As String
            ''' <summary>
            ''' Expands to path length and frequency, while the collapsed row shows the loss itself
            ''' through gFSL.ToString.
            ''' </summary>
            <DisplayName("Free-Space Path Loss"), [ReadOnly](True), Description("Free-Space Path Loss (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property FSL As gResult.gC.gFSL
            <DisplayName("C"), [ReadOnly](True), Description("C (dB).")> _
            Public Property C As String
            <DisplayName("Co"), [ReadOnly](True), Description("Co (dB).")> _
            Public Property C0 As String

            ''' <summary>
            ''' Only the path-loss child uses freq, to display it; every other value comes from res.
            ''' Math.Round(x, 2) rounds midpoints to even by default, so 2.125 becomes 2.12.
            ''' ToString then formats with the current culture, so the decimal separator can be a
            ''' comma.
            ''' </summary>
            Sub New(res As CI.Result, ByVal freq As Single)
                TransmitEIRP = New gResult.gC.gEIRP(res)
                TransmitEIRPd = New gResult.gC.gEIRPd(res)
                ReceiveGain = Math.Round(res.vReceiveGain, 2).ToString
                FSL = New gResult.gC.gFSL(res, freq)
                C = Math.Round(res.C, 2).ToString
                C0 = Math.Round(res.C0, 2).ToString
            End Sub

            ''' <summary>
            ''' The collapsed text of the C row is the rounded carrier level captured in the
            ''' constructor.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return C.ToString
            End Function

            <Serializable()> _
            Partial Public Class gEIRP
                <DisplayName("Transmit Power"), [ReadOnly](True), Description("Downlink transmit power (dBW).")> _
                Public Property TransmitPower As String
                <DisplayName("Transmit Gain"), [ReadOnly](True), Description("Downlink Satellite Gain at Earth Station Location (dBi).")> _
                Public Property TransmitGain As String
                ''' <summary>
                ''' Kept so ToString can recompute EIRP from the unrounded inputs rather than from
                ''' the two text properties.
                ''' </summary>
                Private result As CI.Result
                Sub New(_result As CI.Result)
                    result = _result
                    TransmitPower = Math.Round(result.vPower, 2).ToString
                    TransmitGain = Math.Round(result.vTransmitGain, 2).ToString
                End Sub

                ''' <summary>
                ''' EIRP in dBW is power plus gain, summed before rounding. With vPower 10.004 and
                ''' vTransmitGain 30.004, the children show 10 and 30 but the row shows 40.01, so
                ''' the displayed parts need not add up exactly.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.vPower + result.vTransmitGain, 2).ToString
                End Function
            End Class


            <Serializable()> _
            Partial Public Class gEIRPd
                <DisplayName("Transmit PSD"), [ReadOnly](True), Description("Downlink transmit psd (dBW/Hz).")> _
                Public Property TransmitPSD As String
                <DisplayName("Transmit Gain"), [ReadOnly](True), Description("Downlink Satellite Gain at Earth Station Location (dBi).")> _
                Public Property TransmitGain As String
                Private result As CI.Result
                ''' <summary>
                ''' Same layout as gEIRP, but with the power spectral density, so the collapsed row
                ''' is the EIRP density in dBW/Hz.
                ''' </summary>
                Sub New(_result As CI.Result)
                    result = _result
                    TransmitPSD = Math.Round(result.vPSD, 2).ToString
                    TransmitGain = Math.Round(result.vTransmitGain, 2).ToString
                End Sub

                ''' <summary>
                ''' PSD plus gain gives EIRP density. For example, -50.3 dBW/Hz and 32.1 dBi give
                ''' -18.2, rounded after the sum.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.vPSD + result.vTransmitGain, 2).ToString
                End Function
            End Class


            <Serializable()> _
            Partial Public Class gFSL
                <DisplayName("Path Length"), [ReadOnly](True), Description("Path Length (km).")> _
                Public Property PathLength As String
                <DisplayName("Frequency"), [ReadOnly](True), Description("Frequency (MHz).")> _
                Public Property Frequency As String
                Private result As CI.Result
                ''' <summary>
                ''' The frequency is not read from the result; the caller passes it in and it is
                ''' only rounded and formatted here. The path length comes from the result.
                ''' </summary>
                Sub New(_result As CI.Result, ByVal freq As Single)
                    result = _result
                    PathLength = Math.Round(result.vPathLength, 2).ToString
                    Frequency = Math.Round(freq, 2).ToString
                End Sub

                ''' <summary>
                ''' The collapsed text is the loss already computed on the result; nothing here
                ''' derives it from the path length and frequency shown as children.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.vFSL, 2).ToString
                End Function
            End Class
        End Class

        <Serializable()> _
        Partial Public Class gI
            <DisplayName("Transmit EIRP"), [ReadOnly](True), Description("Downlink EIRP (dBW)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property TransmitEIRP As gI.gEIRP
            <DisplayName("Transmit EIRPd"), [ReadOnly](True), Description("Downlink EIRP Density (dBW/Hz)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property TransmitEIRPd As gI.gEIRPd
            ''' <summary>
            ''' Here receive gain is expandable: its only child is the off-axis angle, and its
            ''' collapsed text is the gain from the result.
            ''' </summary>
            <DisplayName("Receive Gain"), [ReadOnly](True), Description("Off-Axis Earth Station Gain (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property ReceiveGain As gI.gReceiveGain
            <DisplayName("Free-Space Path Loss"), [ReadOnly](True), Description("Free-Space Path Loss (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property FSL As gI.gFSL
            <DisplayName("I"), [ReadOnly](True), Description("I (dB).")> _
            Public Property I As Single
            <DisplayName("Io"), [ReadOnly](True), Description("Io (dB).")> _
            Public Property I0 As Single

            Sub New(res As CI.Result, ByVal freq As Single)
                TransmitEIRP = New gI.gEIRP(res)
                TransmitEIRPd = New gI.gEIRPd(res)
                ReceiveGain = New gI.gReceiveGain(res)
                FSL = New gI.gFSL(res, freq)
                I = CSng(Math.Round(res.I, 2))
                I0 = CSng(Math.Round(res.I0, 2))
            End Sub

            Public Overrides Function ToString() As String
                Return I.ToString
            End Function

            <Serializable()> _
            Partial Public Class gEIRP
                <DisplayName("Transmit Power"), [ReadOnly](True), Description("Downlink transmit power (dBW).")> _
                Public Property TransmitPower As String
                <DisplayName("Transmit Gain"), [ReadOnly](True), Description("Downlink Satellite Gain at Earth Station Location (dBi).")> _
                Public Property TransmitGain As String
                Private result As CI.Result
                ''' <summary>
                ''' Same pattern as gC.gEIRP, but taken from the i-prefixed power and gain of the
                ''' result.
                ''' </summary>
                Sub New(_result As CI.Result)
                    result = _result
                    TransmitPower = Math.Round(result.iPower, 2).ToString
                    TransmitGain = Math.Round(result.iTransmitGain, 2).ToString
                End Sub

                ''' <summary>
                ''' As on the carrier side, the sum is rounded once, so it can differ in the last
                ''' digit from adding the two displayed children.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iPower + result.iTransmitGain, 2).ToString
                End Function
            End Class


            <Serializable()> _
            Partial Public Class gEIRPd
                <DisplayName("Transmit PSD"), [ReadOnly](True), Description("Downlink transmit psd (dBW/Hz).")> _
                Public Property TransmitPSD As String
                <DisplayName("Transmit Gain"), [ReadOnly](True), Description("Downlink Satellite Gain at Earth Station Location (dBi).")> _
                Public Property TransmitGain As String
                Private result As CI.Result
                ''' <summary>
                ''' Interfering-side density view, built from iPSD and iTransmitGain in the same way
                ''' as gC.gEIRPd.
                ''' </summary>
                Sub New(_result As CI.Result)
                    result = _result
                    TransmitPSD = Math.Round(result.iPSD, 2).ToString
                    TransmitGain = Math.Round(result.iTransmitGain, 2).ToString
                End Sub

                ''' <summary>
                ''' For example, iPSD -60.126 and iTransmitGain 20.004 give -40.122, shown as
                ''' -40.12.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iPSD + result.iTransmitGain, 2).ToString
                End Function
            End Class


            <Serializable()> _
            Partial Public Class gReceiveGain
                <DisplayName("Off-Axis Angle"), [ReadOnly](True), Description("Off-Axis Angle/Topocentric Angle (deg).")> _
                Public Property OffAxisAngle As String

                ''' <summary>
                ''' Read by ToString to show the receive gain; no child property displays the gain
                ''' itself.
                ''' </summary>
                Public result As CI.Result
                Sub New(_result As CI.Result)
                    result = _result
                    OffAxisAngle = Math.Round(result.ESOffAxisAngle, 2).ToString
                End Sub

                ''' <summary>
                ''' The collapsed text is iReceiveGain from the result, read at call time, while the
                ''' only child row is the off-axis angle.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iReceiveGain, 2).ToString
                End Function
            End Class


            <Serializable()> _
            Partial Public Class gFSL
                <DisplayName("Path Length"), [ReadOnly](True), Description("Path Length (km).")> _
                Public Property PathLength As String
                <DisplayName("Frequency"), [ReadOnly](True), Description("Frequency (MHz).")> _
                Public Property Frequency As String
                Private result As CI.Result
                ''' <summary>
                ''' Same as gC.gFSL, but uses the i-prefixed path length; ToString shows iFSL from
                ''' the result.
                ''' </summary>
                Sub New(_result As CI.Result, ByVal freq As Single)
                    result = _result
                    PathLength = Math.Round(result.iPathLength, 2).ToString
                    Frequency = Math.Round(freq, 2).ToString
                End Sub

                Public Overrides Function ToString() As String
                    Return Math.Round(result.iFSL, 2).ToString
                End Function
            End Class

        End Class

        <Serializable()> _
        Partial Public Class gCI
            <DisplayName("C/I Basic"), [ReadOnly](True), Description("Basic C/I (dB).")> _
            Public Property CI_Basic As String
            <DisplayName("BW Adjustment Factor"), [ReadOnly](True), Description("Bandwidth adjustment factor (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property BWAdjustmentFactor As gBWAdjustmentFactor
            <DisplayName("Additional Isolation"), [ReadOnly](True), Description("Additional Isolation (dB).")> _
            Public Property AdditionalIsolation As String
            <DisplayName("C/I"), [ReadOnly](True), Description("C/I (dB).")> _
            Public Property CI As String

            ''' <summary>
            ''' An absent additional isolation is shown as 0, the same as an isolation of zero dB,
            ''' whereas absent provided values in the other views show "(none)". This class keeps no
            ''' result, so its collapsed text is the string captured here.
            ''' </summary>
            Sub New(result As CI.Result)
                CI_Basic = Math.Round(result.CoverI_Basic, 2).ToString
                BWAdjustmentFactor = New gBWAdjustmentFactor(result)
                If result.AdditionalIsolation.HasValue Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else
                    AdditionalIsolation = 0.ToString
                End If
                CI = Math.Round(result.CoverI, 2).ToString
            End Sub

            ''' <summary>
            ''' Returns the rounded C/I fixed at construction, so later changes to the result do not
            ''' show up in this row.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return CI
            End Function

            <Serializable()> _
            Partial Public Class gBWAdjustmentFactor
                <DisplayName("Provided BW Adjustment Factor"), [ReadOnly](True), Description("Provided Bandwidth adjustment factor (dB).")> _
                Public Property ProvidedBWAdjustmentFactor As String
                <DisplayName("Calculated BW Adjustment Factor"), [ReadOnly](True), Description("Calculated Bandwidth adjustment factor (dB).")> _
                Public Property CalculatedBWAdjustmentFactor As String
                Private result As CI.Result
                ''' <summary>
                ''' The provided factor is optional and shows "(none)" when absent, while the
                ''' calculated factor is always filled in. Both come from separate members of the
                ''' result.
                ''' </summary>
                Sub New(_result As CI.Result)
                    result = _result
                    If result.BWAdjustmentFactor.HasValue Then
                        ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString
                    Else
                        ProvidedBWAdjustmentFactor = "(none)"
                    End If
                    CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString
                End Sub

                ''' <summary>
                ''' The collapsed row shows the result's own BandwidthAdjustmentFactor. Which of the
                ''' two children it matches is decided by the result, not by this class.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString
                End Function
            End Class
        End Class

        <Serializable()> _
        Partial Public Class gCN
            <DisplayName("Filed C/N"), [ReadOnly](True), Description("Filed C/N (dB).")> _
            Public Property ProvidedCN As String
            <DisplayName("Calculated C/N"), [ReadOnly](True), Description("Calculated C/N (dB).")> _
            Public Property CalculatedCN As String
            Private result As CI.Result

            ''' <summary>
            ''' Filed C/N is optional. For example, vCN = Nothing with a calculated 14.236 gives the
            ''' rows "(none)" and 14.24.
            ''' </summary>
            Sub New(_result As CI.Result)
                result = _result
                If result.vCN.HasValue Then
                    ProvidedCN = Math.Round(result.vCN.Value, 2).ToString
                Else
                    ProvidedCN = "(none)"
                End If

                CalculatedCN = Math.Round(result.CoverN_Calculated, 2).ToString
            End Sub

            ''' <summary>
            ''' The collapsed text is CoverN, read from the result at call time; it is a separate
            ''' member from both child values.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Math.Round(result.CoverN, 2).ToString
            End Function
        End Class

        <Serializable()> _
        Partial Public Class gMargin
            <DisplayName("Required C/I"), [ReadOnly](True), Description("Required C/I (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property RequiredCI As gMargin.gRequiredCI
            Private result As CI.Result
            ''' <summary>
            ''' The margin row has a single expandable child, the required C/I. That child expands
            ''' further to the provided and calculated figures.
            ''' </summary>
            Sub New(_result As CI.Result)
                result = _result
                RequiredCI = New gMargin.gRequiredCI(result)
            End Sub

            ''' <summary>
            ''' Margin is read from the result on each call and rounded to two decimals.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Math.Round(result.Margin, 2).ToString
            End Function

            <Serializable()> _
            Partial Public Class gRequiredCI
                <DisplayName("Provided Required C/I"), [ReadOnly](True), Description("Provided required C/I (dB).")> _
                Public Property ProvidedRequiredCI As String
                <DisplayName("Calculated Required C/I"), [ReadOnly](True), Description("Calculated required C/I (dB).")> _
                Public Property CalculatedRequiredCI As String
                Private result As CI.Result

                ''' <summary>
                ''' A missing provided requirement shows "(none)"; the calculated requirement is
                ''' always filled in from CIRequired_Calculated.
                ''' </summary>
                Sub New(_result As CI.Result)
                    result = _result
                    If result.RequiredCI.HasValue Then
                        ProvidedRequiredCI = Math.Round(result.RequiredCI.Value, 2).ToString
                    Else
                        ProvidedRequiredCI = "(none)"
                    End If
                    CalculatedRequiredCI = Math.Round(result.CIRequired_Calculated, 2).ToString
                End Sub

                ''' <summary>
                ''' The collapsed text is the result's CIRequired, a separate member from both child
                ''' rows.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.CIRequired, 2).ToString
                End Function
            End Class
        End Class


        <Serializable()> _
        Partial Public Class gC0I0
            <DisplayName("Co/Io Basic"), [ReadOnly](True), Description("Basic Co/Io (dB).")> _
            Public Property C0I0_Basic As String
            <DisplayName("Additional Isolation"), [ReadOnly](True), Description("Additional Isolation (dB).")> _
            Public Property AdditionalIsolation As String
            <DisplayName("Co/Io"), [ReadOnly](True), Description("Co/Io (dB).")> _
            Public Property C0I0 As String

            ''' <summary>
            ''' Density counterpart of gCI without a bandwidth term; an absent isolation again shows
            ''' as 0. No result is kept, so ToString returns the text fixed here.
            ''' </summary>
            Sub New(result As CI.Result)
                C0I0_Basic = Math.Round(result.C0overI0_Basic, 2).ToString
                If result.AdditionalIsolation.HasValue Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else
                    AdditionalIsolation = 0.ToString
                End If
                C0I0 = Math.Round(result.C0overI0, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                Return C0I0
            End Function
        End Class

        <Serializable()> _
        Partial Public Class gCNI
            ''' <summary>
            ''' The only property declared here is the bandwidth adjustment row. Its type is gCNI's
            ''' own nested gBWAdjustmentFactor, a different type from the one under gCI.
            ''' </summary>
            <DisplayName("BW Adjustment Factor"), [ReadOnly](True), Description("Bandwidth adjustment factor (dB)."), TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property BWAdjustmentFactor As gCNI.gBWAdjustmentFactor
            Private _AdditionalIsolation As String
            Private _CNI As String
        End Class

    End Class
End Class
