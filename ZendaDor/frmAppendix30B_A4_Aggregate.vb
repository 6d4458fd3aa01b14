Imports System.ComponentModel
Imports ZendaDor.Coordination

''' <summary>
''' Appendix 30B Annex 4 aggregate: the downlink and uplink C/N and C/I of a test point give the
''' aggregate C/I and its degradation against the reference value (Appendix30B_Annex4.ResultAggregate).
''' </summary>
Public Class frmAppendix30B_A4_Aggregate
    Inherits frmCalculationBase

    ''' <summary>
    ''' Only the window caption is set here; stored data, input and results pass through the
    ''' InputFromInit, ToInitObject and Result overrides below.
    ''' </summary>
    Public Sub New()
        Text = "AP30B A4 Calculation (Aggregate)"
    End Sub

    ''' <summary>
    ''' Each nullable value stays Nothing until entered or copied from a stored result; the type is
    ''' serializable so InitObject can hold it.
    ''' </summary>
    <Serializable()> Public Class gInputData
        <Category("Downlink"), DisplayName("C/N (dB)")> Public Property DownlinkCN As Single?
        <Category("Downlink"), DisplayName("C/I (dB)")> Public Property DownlinkCI As Single?
        <Category("Uplink"), DisplayName("C/N (dB)")> Public Property UplinkCN As Single?
        <Category("Uplink"), DisplayName("C/I (dB)")> Public Property UplinkCI As Single?
        <Category("Aggregate"), DisplayName("Accepted C/I (dB)")> Public Property AcceptedCI As Single?
        ''' <summary>
        ''' Pass compares Degradation with this, so with the default 0.05 a degradation of 0.03
        ''' passes and 0.06 fails.
        ''' </summary>
        <Category("Aggregate"), DisplayName("Tolerance (dB)")> Public Property AggTolerance As Single = 0.05

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A missing downlink or uplink part leaves both of its values Nothing rather than failing.
        ''' </summary>
        Public Sub New(ByVal result As Appendix30B_Annex4.ResultAggregate)
            If result.objDown IsNot Nothing Then
                DownlinkCN = result.objDown.Result.CoverN
                DownlinkCI = result.objDown.Result.CoverI
            End If
            If result.objUp IsNot Nothing Then
                UplinkCN = result.objUp.Result.CoverN
                UplinkCI = result.objUp.Result.CoverI
            End If
            ' Copied whether or not either part exists, so the stored tolerance replaces the 0.05
            ' default.
            AcceptedCI = result.AcceptedCI
            AggTolerance = result.AggTolerance
        End Sub
    End Class

    <Serializable()> Public Class InitObject
        Public currentData As New gInputData

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Rebuilds the editable input from a stored aggregate result, using the gInputData
        ''' constructor above.
        ''' </summary>
        Public Sub New(ByVal result As Appendix30B_Annex4.ResultAggregate)
            currentData = New gInputData(result)
        End Sub
    End Class

    ''' <summary>
    ''' Holds a reference to the input, not a copy, and caches nothing, so each property read reruns
    ''' its lookup on the current input values.
    ''' </summary>
    Public Class gResult
        Private ReadOnly obj As gInputData

        Public Sub New(ByVal _obj As gInputData)
            obj = _obj
        End Sub

        <Category("Result"), DisplayName("Aggregate C/N (dB)")> Public ReadOnly Property CN As Single
            Get
                Return Appendix30B_Annex4.ResultAggregate.CNLookup(obj.DownlinkCN, obj.UplinkCN)
            End Get
        End Property
        <Category("Result"), DisplayName("Reference Value (dB)")> Public ReadOnly Property ReferenceValue As Single
            Get
                Return Appendix30B_Annex4.ResultAggregate.ReferenceValueLookup(obj.DownlinkCN, obj.UplinkCN, obj.AcceptedCI)
            End Get
        End Property
        <Category("Result"), DisplayName("Aggregate C/I (dB)")> Public ReadOnly Property CI As Single
            Get
                Return Appendix30B_Annex4.ResultAggregate.CILookup(obj.DownlinkCI, obj.DownlinkCN, obj.UplinkCI, obj.UplinkCN, obj.AcceptedCI)
            End Get
        End Property
        <Category("Result"), DisplayName("Degradation (dB)")> Public ReadOnly Property Degradation As Single
            Get
                Return Appendix30B_Annex4.ResultAggregate.DegradationLookup(obj.DownlinkCI, obj.DownlinkCN, obj.UplinkCI, obj.UplinkCN, obj.AcceptedCI)
            End Get
        End Property
        ''' <summary>
        ''' Reads Degradation again, so the lookup runs once more. A degradation exactly equal to
        ''' the tolerance counts as a pass.
        ''' </summary>
        <Category("Result"), DisplayName("Pass")> Public ReadOnly Property Pass As Boolean
            Get
                Return Degradation <= obj.AggTolerance
            End Get
        End Property
    End Class

    ''' <summary>The report variables (Main.ConstructReport) of the input and its result.</summary>
    Public Shared Function ConstructLocalVariables(ByVal obj As gInputData) As Dictionary(Of String, String)
        ' Input values use plain ToString, so an unset nullable gives an empty string. Result
        ' values are rounded to two places in the current culture, e.g. 1.236 gives "1.24".
        Dim vars As New Dictionary(Of String, String)
        vars.Add("DOWNCN", obj.DownlinkCN.ToString)
        vars.Add("DOWNCI", obj.DownlinkCI.ToString)
        vars.Add("UPCN", obj.UplinkCN.ToString)
        vars.Add("UPCI", obj.UplinkCI.ToString)
        vars.Add("ACCEPTEDCI", obj.AcceptedCI.ToString)
        vars.Add("TOLERANCE", obj.AggTolerance.ToString)
        ' DEGRADATION and PASS each compute the degradation separately, because Pass reads the
        ' property again.
        Dim r As New gResult(obj)
        vars.Add("CN", r.CN.ToString("0.00"))
        vars.Add("CI", r.CI.ToString("0.00"))
        vars.Add("REFERENCE", r.ReferenceValue.ToString("0.00"))
        vars.Add("DEGRADATION", r.Degradation.ToString("0.00"))
        vars.Add("PASS", If(r.Pass, "Pass", "Fail"))
        Return vars
    End Function

    Protected Overrides ReadOnly Property LicenceModule As ModuleStatus
        Get
            Return MODULE_AP30B_A4
        End Get
    End Property

    Protected Overrides ReadOnly Property DataName As String
        Get
            Return "Appendix 30B Annex 4"
        End Get
    End Property

    Protected Overrides Function InputFromInit(ByVal obj As Object) As Object
        ' Any other object, including Nothing, gives Nothing.
        If TypeOf obj Is InitObject Then Return CType(obj, InitObject).currentData
        Return Nothing
    End Function

    Protected Overrides Function ToInitObject(ByVal objData As Object) As Object
        Dim obj As New InitObject
        ' Nothing keeps the new, empty gInputData. Any other type that is not gInputData makes
        ' CType throw InvalidCastException.
        If objData IsNot Nothing Then obj.currentData = CType(objData, gInputData)
        Return obj
    End Function

    Public Overrides Function Result(ByVal objData As Object) As Object
        ' CType throws InvalidCastException when objData is not a gInputData.
        Return New gResult(CType(objData, gInputData))
    End Function
End Class
