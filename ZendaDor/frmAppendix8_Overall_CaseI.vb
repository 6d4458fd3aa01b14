Imports System.ComponentModel
Imports ZendaDor.Coordination.Appendix8

''' <summary>
''' Appendix 8 overall Case I: the downlink and uplink ΔT of a satellite link with its NGMA noise
''' temperatures and transmission gains give the overall ΔT and ΔT/T (ResultOverall_CaseI).
''' </summary>
Public Class frmAppendix8_Overall_CaseI
    Inherits frmCalculationBase

    Public Sub New()
        Text = "AP8 Calculation (Overall Case I)"
    End Sub

    ''' <summary>
    ''' The input object edited in a property grid, where Category groups each value and DisplayName
    ''' labels it. Nullable types let an unset ΔT stay empty rather than read as zero, while the
    ''' NGMA values start at 100 K and 0 dB.
    ''' </summary>
    <Serializable()> Public Class gInputData
        <Category("Input"), DisplayName("Downlink ΔT (K)")> Public Property DownlinkDeltaT As Double?
        <Category("Input"), DisplayName("Uplink ΔT (K)")> Public Property UplinkDeltaT As Double?
        <Category("NGMA"), DisplayName("Noise Temperature Low (K)")> Public Property NoiseTemperatureLow As Integer? = 100
        <Category("NGMA"), DisplayName("Noise Temperature High (K)")> Public Property NoiseTemperatureHigh As Integer? = 100
        <Category("NGMA"), DisplayName("Transmission Gain Low (dB)")> Public Property GainLow As Single? = 0
        <Category("NGMA"), DisplayName("Transmission Gain High (dB)")> Public Property GainHigh As Single? = 0

        ''' <summary>
        ''' Builds a new cNGMAData from the four current values on every call, so a gResult keeps
        ''' the NGMA values as they were when it was made.
        ''' </summary>
        Public Function ToNGMA() As cNGMAData
            Return New cNGMAData With {.NoiseTemperature_Low = NoiseTemperatureLow, .NoiseTemperature_High = NoiseTemperatureHigh, .Gain_Low = GainLow, .Gain_High = GainHigh}
        End Function
    End Class

    ''' <summary>
    ''' The serialisable wrapper stored in InitObject; its second constructor rebuilds the inputs
    ''' from a saved ResultOverall_CaseI.
    ''' </summary>
    <Serializable()> Public Class InputDataHolder
        Public Data As New gInputData

        Public Sub New()
        End Sub

        ''' <summary>
        ''' result itself must not be Nothing, because its members are read without a check. Any
        ''' part of it that is Nothing leaves the matching defaults in Data.
        ''' </summary>
        Public Sub New(ByVal result As ResultOverall_CaseI)
            ' Only the ΔT of each link's result is taken over; nothing else from the link results
            ' is kept.
            If result.objDown IsNot Nothing Then Data.DownlinkDeltaT = result.objDown.Result.DeltaT
            If result.objUp IsNot Nothing Then Data.UplinkDeltaT = result.objUp.Result.DeltaT
            If result.objNGMA IsNot Nothing Then
                Data.NoiseTemperatureLow = result.objNGMA.NoiseTemperature_Low
                Data.NoiseTemperatureHigh = result.objNGMA.NoiseTemperature_High
                Data.GainLow = result.objNGMA.Gain_Low
                Data.GainHigh = result.objNGMA.Gain_High
            End If
        End Sub
    End Class

    <Serializable()> Public Class InitObject
        Public currentData As New InputDataHolder

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Lets the form open from an existing overall result, with the inputs filled in from that
        ''' result.
        ''' </summary>
        Public Sub New(ByVal result As ResultOverall_CaseI)
            currentData = New InputDataHolder(result)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the inputs copied at construction and recomputes each displayed value on every read
    ''' through the shared ResultOverall_CaseI functions. A gResult therefore does not follow later
    ''' edits of the input.
    ''' </summary>
    Public Class gResult
        Private ReadOnly dtDown, dtUp As Double?
        Private ReadOnly objNGMA As cNGMAData

        ''' <summary>objFreq is not used by the overall result; it is there for the shape of the other gResult classes.</summary>
        Public Sub New(ByVal obj As gInputData, ByVal objFreq As Object)
            dtDown = obj.DownlinkDeltaT
            dtUp = obj.UplinkDeltaT
            objNGMA = obj.ToNGMA
        End Sub

        <Category("Result"), DisplayName("ΔT (K)")> Public ReadOnly Property DeltaT As Double
            Get
                Return ResultOverall_CaseI.CalculateDeltaT(dtDown, dtUp, objNGMA)
            End Get
        End Property
        <Category("Result"), DisplayName("ΔT/T (%)")> Public ReadOnly Property DeltaToverT As Double
            Get
                Return ResultOverall_CaseI.DToverT(dtDown, dtUp, objNGMA)
            End Get
        End Property
        <Category("Result"), DisplayName("Transmission Gain (dB)")> Public ReadOnly Property TransmissionGain As Double
            Get
                Return ResultOverall_CaseI.TransmissionGain(dtDown, dtUp, objNGMA)
            End Get
        End Property
        <Category("Result"), DisplayName("Noise Temperature (K)")> Public ReadOnly Property NoiseTemperature As Integer
            Get
                Return ResultOverall_CaseI.Noise(dtDown, dtUp, objNGMA)
            End Get
        End Property
    End Class

    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_AP8
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "Appendix 8"
        End Get
    End Property

    ''' <summary>
    ''' Anything other than an InitObject, including Nothing, gives Nothing.
    ''' </summary>
    Protected Overrides Function InputFromInit(ByVal obj As Object) As Object
        If TypeOf obj Is InitObject Then Return CType(obj, InitObject).currentData.Data
        Return Nothing
    End Function

    Protected Overrides Function ToInitObject(ByVal objData As Object) As Object
        Dim obj As New InitObject
        ' The given gInputData is stored itself, not a copy, so later edits to it also change this
        ' InitObject. With Nothing, a fresh default input is kept.
        If objData IsNot Nothing Then obj.currentData.Data = CType(objData, gInputData)
        Return obj
    End Function

    ''' <summary>
    ''' objData must be a gInputData. Nothing passes CType but makes the gResult constructor throw
    ''' when it reads the ΔT values, and the frequency argument is Nothing because the overall
    ''' result needs none.
    ''' </summary>
    Public Overrides Function Result(ByVal objData As Object) As Object
        Return New gResult(CType(objData, gInputData), Nothing)
    End Function
End Class
