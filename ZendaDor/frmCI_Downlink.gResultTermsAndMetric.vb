' Turns one Coordination.CI.Result into groups of read-only, pre-formatted text values for
' labelled display: C/(N+I), Co/(No+Io), I/N and Io/No, plus a byte-backed enumeration of metric
' codes. Each outer class reads the result once in its constructor, rounds each figure to two
' decimals and keeps only the text. Nested objects for the bandwidth adjustment factor and the
' basic Co/No are built from the same result and keep a reference to it. An outer ToString returns
' its stored headline figure, while a nested ToString reads the result again on every call.
' DisplayName, Description and ReadOnly attributes give each property its label, help text and
' edit state for component-model editors.
Imports System.ComponentModel

Partial Class frmCI_Downlink
    Inherits frmDock

    Partial Public Class gResult
        ''' <summary>
        ''' Describes the bandwidth adjustment factor and the additional isolation for co-channel analysis.
        ''' </summary>
        Partial Public Class gCNI

            ''' <summary>
            ''' ReadOnly only affects editors that honour component-model metadata; the setter stays
            ''' public and is what the constructor uses to fill the value.
            ''' </summary>
            <DisplayName("Additional Isolation")>
            <[ReadOnly](True)>
            <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation() As String
                Get
                    Return _AdditionalIsolation
                End Get
                Set(ByVal value As String)
                    _AdditionalIsolation = value
                End Set
            End Property

            <DisplayName("C/(N+I)")>
            <[ReadOnly](True)>
            <Description("C/(N+I) (dB).")>
            Public Property CNI() As String
                Get
                    Return _CNI
                End Get
                Set(ByVal value As String)
                    _CNI = value
                End Set
            End Property

            ''' <summary>
            ''' Builds the nested factor object first, then the isolation and the final figure, all
            ''' from the same result. When isolation has no value it shows as "0", so a missing
            ''' isolation cannot be told apart from a real 0 dB one.
            ''' </summary>
            Public Sub New(ByVal result As Coordination.CI.Result)
                BWAdjustmentFactor = New gBWAdjustmentFactor(result)
                If result.AdditionalIsolation.HasValue Then
                    ' Math.Round with two digits rounds an exact midpoint to the even digit, and
                    ' Double.ToString drops trailing zeros and uses the current culture's
                    ' separator. For example, 12.345678 becomes "12.35" and 4.1 shows as "4.1",
                    ' not "4.10".
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString()
                Else
                    AdditionalIsolation = 0.ToString()
                End If
                ' The headline C/(N+I) is read directly from the result as a single value, not
                ' computed here from the factor or the isolation.
                CNI = Math.Round(result.CoverNPlusI, 2).ToString()
            End Sub

            ''' <summary>
            ''' Returning the stored C/(N+I) text lets a one-line rendering of this object show its
            ''' headline figure.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return CNI
            End Function

            ''' <summary>
            ''' Describes the bandwidth adjustment factor.
            ''' </summary>
            <Serializable()> Public Class gBWAdjustmentFactor
                ''' <summary>
                ''' Provided BW adjustment factor.
                ''' </summary>
                Private _ProvidedBWAdjustmentFactor As String
                ''' <summary>
                ''' Calculated BW adjustment factor.
                ''' </summary>
                Private _CalculatedBWAdjustmentFactor As String
                ''' <summary>
                ''' Kept so ToString can read the effective factor when it is called. Because the
                ''' class is marked Serializable, binary serialization also follows this reference,
                ''' so Result must be serializable too.
                ''' </summary>
                Private result As Coordination.CI.Result

                <DisplayName("Provided BW Adjustment Factor")>
                <[ReadOnly](True)>
                <Description("Provided Bandwidth adjustment factor (dB).")>
                Public Property ProvidedBWAdjustmentFactor() As String
                    Get
                        Return _ProvidedBWAdjustmentFactor
                    End Get
                    Set(ByVal value As String)
                        _ProvidedBWAdjustmentFactor = value
                    End Set
                End Property

                <DisplayName("Calculated BW Adjustment Factor")>
                <[ReadOnly](True)>
                <Description("Calculated Bandwidth adjustment factor (dB).")>
                Public Property CalculatedBWAdjustmentFactor() As String
                    Get
                        Return _CalculatedBWAdjustmentFactor
                    End Get
                    Set(ByVal value As String)
                        _CalculatedBWAdjustmentFactor = value
                    End Set
                End Property

                ''' <summary>
                ''' Takes a snapshot of the provided and calculated factors. A provided factor that
                ''' has no value becomes the text "(none)" rather than a number, so an absent input
                ''' stays visibly absent.
                ''' </summary>
                Public Sub New(ByVal _result As Coordination.CI.Result)
                    result = _result
                    If result.BWAdjustmentFactor.HasValue Then
                        ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString()
                    Else
                        ProvidedBWAdjustmentFactor = "(none)"
                    End If
                    ' The calculated factor is not nullable here and is always shown as a rounded
                    ' number, even when no provided factor exists.
                    CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString()
                End Sub

                ''' <summary>
                ''' Reads BandwidthAdjustmentFactor, a third value distinct from both properties,
                ''' from the stored result at call time. If the result changes after construction,
                ''' this text can differ from the snapshots taken in the constructor.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString()
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Includes the basic Co/No and the additional isolation for co-channel analysis.
        ''' </summary>
        <Serializable()> Public Class gC0N0I0
            ''' <summary>
            ''' Describes the basic Co/No. 
            ''' </summary>
            Private _C0N0 As gC0N0
            ''' <summary>
            ''' Specifies the overall Co/(No+Io) value (for co-channel frequency integration,polarization or site diversity) for the specific interference path (dB).
            ''' </summary>
            Private _AdditionalIsolation As String
            ''' <summary>
            ''' Specifies the effective total interference into the wanted receiver due to all co-channel interfering transmitters as Co/(No+Io)(dB).
            ''' </summary>
            Private _C0N0I0 As String

            ''' <summary>
            ''' The TypeConverter attribute names gExpandableObjectConverter for this property, so
            ''' that converter, not the default one, governs how the nested Co/No object is shown.
            ''' </summary>
            <DisplayName("Co/No")>
            <[ReadOnly](True)>
            <Description("Co/No (dB).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property C0N0() As gC0N0
                Get
                    Return _C0N0
                End Get
                Set(ByVal value As gC0N0)
                    _C0N0 = value
                End Set
            End Property

            <DisplayName("Additional Isolation")>
            <[ReadOnly](True)>
            <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation() As String
                Get
                    Return _AdditionalIsolation
                End Get
                Set(ByVal value As String)
                    _AdditionalIsolation = value
                End Set
            End Property

            <DisplayName("Co/(No+Io)")>
            <[ReadOnly](True)>
            <Description("Co/(No+Io) (dB).")>
            Public Property C0N0I0() As String
                Get
                    Return _C0N0I0
                End Get
                Set(ByVal value As String)
                    _C0N0I0 = value
                End Set
            End Property

            ''' <summary>
            ''' Same order as the other groups: nested object first, then the isolation (missing
            ''' becomes "0"), then the headline value. Each figure is rounded to two decimals before
            ''' becoming text.
            ''' </summary>
            Public Sub New(ByVal result As Coordination.CI.Result)
                C0N0 = New gC0N0(result)
                If result.AdditionalIsolation.HasValue Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString()
                Else
                    AdditionalIsolation = 0.ToString()
                End If
                ' C0overN0PlusI0 is taken as computed by the result; the displayed parts are
                ' rounded separately and are not combined here.
                C0N0I0 = Math.Round(result.C0overN0PlusI0, 2).ToString()
            End Sub

            Public Overrides Function ToString() As String
                Return C0N0I0
            End Function

            ''' <summary>
            ''' Describes the basic Co/No.
            ''' </summary>
            <Serializable()> Public Class gC0N0
                ''' <summary>
                ''' The Co/No denied in the Definitions file. If it is a none value it returns '(none)'.
                ''' </summary>
                Private _ProvidedCN As String
                ''' <summary>
                ''' Calculated Co/No.
                ''' </summary>
                Private _CalculatedCN As String
                ''' <summary>
                ''' This reference lets ToString report the effective Co/No later. Under binary
                ''' serialization it is written along with the two text fields.
                ''' </summary>
                Private result As Coordination.CI.Result

                <DisplayName("Filed C/N")>
                <[ReadOnly](True)>
                <Description("Filed C/N (dB).")>
                Public Property ProvidedCN() As String
                    Get
                        Return _ProvidedCN
                    End Get
                    Set(ByVal value As String)
                        _ProvidedCN = value
                    End Set
                End Property

                <DisplayName("Calculated Co/No")>
                <[ReadOnly](True)>
                <Description("Calculated Co/No (dB).")>
                Public Property CalculatedCN() As String
                    Get
                        Return _CalculatedCN
                    End Get
                    Set(ByVal value As String)
                        _CalculatedCN = value
                    End Set
                End Property

                ''' <summary>
                ''' A vCN without a value shows as "(none)". The calculated Co/No is always present,
                ''' so a maintainer can compare a filed value against a calculated one, or see that
                ''' only the calculated one exists.
                ''' </summary>
                Public Sub New(ByVal _result As Coordination.CI.Result)
                    result = _result
                    If result.vCN.HasValue Then
                        ProvidedCN = Math.Round(result.vCN.Value, 2).ToString()
                    Else
                        ProvidedCN = "(none)"
                    End If
                    CalculatedCN = Math.Round(result.C0overN0_Calculated, 2).ToString()
                End Sub

                ''' <summary>
                ''' Reports C0overN0, which differs from both the filed and the calculated
                ''' properties, rounded at call time from the live result.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.C0overN0, 2).ToString()
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Includes basic I/N, the basic bandwidth adjustment factor, the additional isolation and the I/N for co-channel analysis.
        ''' </summary>
        <Serializable()> Public Class gIN
            ''' <summary>
            ''' Specifies the interference power per unit bandwidth in excess of the thermal noise power as I/N (dB).
            ''' </summary>
            Private _IN_Basic As String
            ''' <summary>
            ''' This field resolves to gIN's own nested gBWAdjustmentFactor, not the identically
            ''' coded class nested in gCNI. The two are separate types, so an instance of one cannot
            ''' be assigned to a property typed as the other.
            ''' </summary>
            Private _BWAdjustmentFactor As gBWAdjustmentFactor
            ''' <summary>
            ''' Specifies the overall I/N value (for co-channel frequency integration, polarization or site diversity) for the specific interference path (dB).
            ''' </summary>
            Private _AdditionalIsolation As String
            ''' <summary>
            ''' Specifies the effective total interference into the wanted receiver due to all co-channel interfering transmitters as I/N (dB).
            ''' </summary>
            Private _INValue As String

            <DisplayName("I/N Basic")>
            <[ReadOnly](True)>
            <Description("Basic I/N (dB).")>
            Public Property IN_Basic() As String
                Get
                    Return _IN_Basic
                End Get
                Set(ByVal value As String)
                    _IN_Basic = value
                End Set
            End Property

            ''' <summary>
            ''' Expands into the provided and calculated factors, while its collapsed text comes
            ''' from that object's ToString, which reads the effective factor from the result.
            ''' </summary>
            <DisplayName("BW Adjustment Factor")>
            <[ReadOnly](True)>
            <Description("Bandwidth adjustment factor (dB).")>
            <TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property BWAdjustmentFactor() As gBWAdjustmentFactor
                Get
                    Return _BWAdjustmentFactor
                End Get
                Set(ByVal value As gBWAdjustmentFactor)
                    _BWAdjustmentFactor = value
                End Set
            End Property

            <DisplayName("Additional Isolation")>
            <[ReadOnly](True)>
            <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation() As String
                Get
                    Return _AdditionalIsolation
                End Get
                Set(ByVal value As String)
                    _AdditionalIsolation = value
                End Set
            End Property

            <DisplayName("I/N")>
            <[ReadOnly](True)>
            <Description("I/N (dB).")>
            Public Property INValue() As String
                Get
                    Return _INValue
                End Get
                Set(ByVal value As String)
                    _INValue = value
                End Set
            End Property

            ''' <summary>
            ''' Fills basic I/N first, then the nested factor, the isolation and the final I/N. The
            ''' final value comes straight from result.IoverN, so after each figure is rounded the
            ''' shown components are independent readings, not a calculation.
            ''' </summary>
            Public Sub New(ByVal result As Coordination.CI.Result)
                IN_Basic = Math.Round(result.IoverN_Basic, 2).ToString()
                BWAdjustmentFactor = New gBWAdjustmentFactor(result)
                If result.AdditionalIsolation.HasValue Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString()
                Else
                    ' As in the other groups, a missing isolation becomes "0" rather than
                    ' "(none)".
                    AdditionalIsolation = 0.ToString()
                End If
                INValue = Math.Round(result.IoverN, 2).ToString()
            End Sub

            ''' <summary>
            ''' Gives the collapsed display the final I/N text.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return INValue
            End Function

            ''' <summary>
            ''' Describes the bandwidth adjustment factor.
            ''' </summary>
            <Serializable()> Public Class gBWAdjustmentFactor
                ''' <summary>
                ''' Provided BW adjustment factor.
                ''' </summary>
                Private _ProvidedBWAdjustmentFactor As String
                ''' <summary>
                ''' Calculated BW adjustment factor.
                ''' </summary>
                Private _CalculatedBWAdjustmentFactor As String
                ''' <summary>
                ''' The reference is held only for ToString, which reads the effective bandwidth
                ''' adjustment factor lazily.
                ''' </summary>
                Private result As Coordination.CI.Result

                <DisplayName("Provided BW Adjustment Factor")>
                <[ReadOnly](True)>
                <Description("Provided Bandwidth adjustment factor (dB).")>
                Public Property ProvidedBWAdjustmentFactor() As String
                    Get
                        Return _ProvidedBWAdjustmentFactor
                    End Get
                    Set(ByVal value As String)
                        _ProvidedBWAdjustmentFactor = value
                    End Set
                End Property

                <DisplayName("Calculated BW Adjustment Factor")>
                <[ReadOnly](True)>
                <Description("Calculated Bandwidth adjustment factor (dB).")>
                Public Property CalculatedBWAdjustmentFactor() As String
                    Get
                        Return _CalculatedBWAdjustmentFactor
                    End Get
                    Set(ByVal value As String)
                        _CalculatedBWAdjustmentFactor = value
                    End Set
                End Property

                ''' <summary>
                ''' The logic here matches the gCNI version exactly: "(none)" for a missing provided
                ''' factor, and a rounded number for the calculated one.
                ''' </summary>
                Public Sub New(ByVal _result As Coordination.CI.Result)
                    result = _result
                    If result.BWAdjustmentFactor.HasValue Then
                        ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString()
                    Else
                        ProvidedBWAdjustmentFactor = "(none)"
                    End If
                    CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString()
                End Sub

                Public Overrides Function ToString() As String
                    ' The result is re-read on each call, so repeated calls track any later change
                    ' to BandwidthAdjustmentFactor.
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString()
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Includes basic Io/No, the additional isolation, the Io/No and the decrease of quality due to noise for co-channel analysis.
        ''' </summary>
        <Serializable()> Public Class gI0N0
            ''' <summary>
            ''' Specifies the effective total interference into the wanted receiver due to all co-channel interfering transmitters as Io/No (dB).
            ''' </summary>
            Private _I0N0_Basic As String
            ''' <summary>
            ''' Specifies the overall Io/No value (for co-channel frequency integration,polarization or site diversity) for the specific interference path (dB).
            ''' </summary>
            Private _AdditionalIsolation As String
            ''' <summary>
            ''' Specifies the effective total interference into the wanted receiver due to all co-channel interfering transmitters as Io/No with additional isolation (if applied) (dB).
            ''' </summary>
            Private _I0N0 As String
            ''' <summary>
            ''' Specifies the decrease of quality due to noise (ΔT/T as a percentage).
            ''' </summary>
            Private _DTT As String

            <DisplayName("Io/No Basic")>
            <[ReadOnly](True)>
            <Description("Basic Io/No (dB).")>
            Public Property I0N0_Basic() As String
                Get
                    Return _I0N0_Basic
                End Get
                Set(ByVal value As String)
                    _I0N0_Basic = value
                End Set
            End Property

            <DisplayName("Additional Isolation")>
            <[ReadOnly](True)>
            <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation() As String
                Get
                    Return _AdditionalIsolation
                End Get
                Set(ByVal value As String)
                    _AdditionalIsolation = value
                End Set
            End Property

            <DisplayName("Io/No")>
            <[ReadOnly](True)>
            <Description("Io/No (dB).")>
            Public Property I0N0() As String
                Get
                    Return _I0N0
                End Get
                Set(ByVal value As String)
                    _I0N0 = value
                End Set
            End Property

            <DisplayName("ΔT/T")>
            <[ReadOnly](True)>
            <Description("ΔT/T (%).")>
            Public Property DTT() As String
                Get
                    Return _DTT
                End Get
                Set(ByVal value As String)
                    _DTT = value
                End Set
            End Property

            ''' <summary>
            ''' Unlike the other groups, this one holds no nested object and keeps no reference to
            ''' the result. All four values are fixed at construction.
            ''' </summary>
            Public Sub New(ByVal result As Coordination.CI.Result)
                I0N0_Basic = Math.Round(result.I0overN0_Basic, 2).ToString()
                If result.AdditionalIsolation.HasValue Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString()
                Else
                    AdditionalIsolation = 0.ToString()
                End If
                ' I0overN0 is the headline figure returned by ToString and stands apart from
                ' I0N0_Basic.
                I0N0 = Math.Round(result.I0overN0, 2).ToString()
                ' DToverT is rounded the same way as the dB values; per the description it is
                ' shown as a percentage, so 3.456 becomes "3.46".
                DTT = Math.Round(result.DToverT, 2).ToString()
            End Sub

            ''' <summary>
            ''' Returns the stored Io/No text so a collapsed row shows the headline figure.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return I0N0
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Byte storage with explicit, contiguous values from 0 to 6, so casting any byte in that range
    ''' yields a named member. Converting a larger byte still succeeds but produces an unnamed
    ''' value, so any range check is left to the code that converts. The enum is private to the
    ''' form.
    ''' </summary>
    Private Enum enumMetric As Byte
        Margin = 0
        CoverI = 1
        C0overI0 = 2
        CoverNplusI = 3
        C0overN0plusI0 = 4
        IoverN = 5
        I0overN0 = 6
    End Enum
End Class
