' Nested classes that turn one Coordination.CI.Result into read-only, string-valued objects for a
' PropertyGrid. Each constructor reads numbers from the result, rounds them to two decimals and
' stores them as strings, and each class's ToString gives the text shown on its collapsed row.
' Properties typed as another class and marked with gExpandableObjectConverter open into child
' rows that show the provided and calculated parts behind a figure. Some classes keep the result
' and round inside ToString each time it is called, while others return a string fixed at
' construction. A missing nullable input shows as "(none)", except additional isolation, which
' shows "0".
Imports System.ComponentModel
Imports System.ComponentModel.Design

Partial Public Class frmCI_Uplink
    Inherits frmDock
    Implements frmDockInterface
#Region "Variables"
    ''' <summary>
    ''' Byte-backed codes 0 to 6 for the seven metric kinds the form can report; each trailing
    ''' comment names the dB quantity that code stands for.
    ''' </summary>
    Private Enum enumMetric As Byte
        Margin = 0      'C/I dB
        CoverI = 1      'Calculated C/I dB
        C0overI0 = 2    'Co/Io dB
        CoverNplusI = 3 'C/(N + I) dB
        C0overN0plusI0 = 4      'Co/(No + Io) dB
        IoverN = 5      'I/N dB
        I0overN0 = 6    'Io/No dB
    End Enum

#End Region
#Region "Classes"
    '---------------------------------------------------------------
    '   Classes used for the .PropertyGrid
    '---------------------------------------------------------------
    Partial Public Class gResult

        Partial Public Class gI

            Partial Public Class gFSL
                ''' <summary>
                ''' Backing store for Frequency, holding text already rounded to two decimals by the
                ''' constructor.
                ''' </summary>
                Private _Frequency As String

                ''' <summary>
                ''' The ReadOnly attribute only stops editing in the grid; the setter stays public,
                ''' and the constructor relies on it.
                ''' </summary>
                <DisplayName("Frequency")> <[ReadOnly](True)> <Description("Frequency (MHz).")>
                Public Property Frequency As String
                    Get
                        Return _Frequency
                    End Get
                    Set(value As String)
                        _Frequency = value
                    End Set
                End Property

                ''' <summary>
                ''' Keeps the result for ToString, then fixes the path length and frequency as text.
                ''' Math.Round on a Single works on its Double widening, so a freq of 1234.567 shows
                ''' as "1234.57"; ToString follows the current culture's decimal separator.
                ''' </summary>
                Public Sub New(_result As Coordination.CI.Result, freq As Single)
                    result = _result
                    PathLength = Math.Round(result.iPathLength, 2).ToString
                    Me.Frequency = Math.Round(freq, 2).ToString
                End Sub

                ''' <summary>
                ''' The collapsed row shows the free-space loss, rounded from the kept result each
                ''' time the grid asks.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iFSL, 2).ToString
                End Function
            End Class
        End Class

        '---------------
        '   C/I Class
        '---------------
        <Serializable()>
        Public Class gCI
            ''' <summary>
            ''' Basic C/I before the bandwidth adjustment and additional isolation shown below it.
            ''' </summary>
            <DisplayName("C/I Basic")> <[ReadOnly](True)> <Description("Basic C/I (dB).")>
            Public Property CI_Basic As String
            ''' <summary>
            ''' Expandable, so the row shows the effective factor and its children show the provided
            ''' and calculated values.
            ''' </summary>
            <DisplayName("BW Adjustment Factor")> <[ReadOnly](True)> <Description("Bandwidth adjustment factor (dB).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property BWAdjustmentFactor As gBWAdjustmentFactor
            <DisplayName("Additional Isolation")> <[ReadOnly](True)> <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation As String
            <DisplayName("C/I")> <[ReadOnly](True)> <Description("C/I (dB).")>
            Public Property CI As String

            ''' <summary>
            ''' Builds every display string once, from the result as it stands at construction.
            ''' </summary>
            Public Sub New(result As Coordination.CI.Result)
                Me.CI_Basic = Math.Round(result.CoverI_Basic, 2).ToString
                Me.BWAdjustmentFactor = New gBWAdjustmentFactor(result)
                ' With no additional isolation in the result the grid shows "0" rather than
                ' leaving the row blank; a value of 3.456 shows as "3.46".
                If (result.AdditionalIsolation.HasValue) Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else : Me.AdditionalIsolation = 0.ToString
                End If
                ' The final C/I is read from the result rather than added up from the rounded
                ' parts above. The parts can therefore differ from the total by rounding: a basic
                ' value of 20.004 and a factor of 1.004 show as "20" and "1", while a total of
                ' 21.008 shows as "21.01".
                Me.CI = Math.Round(result.CoverI, 2).ToString
            End Sub

            ''' <summary>
            ''' Returns the string fixed in the constructor, so later changes to the result do not
            ''' show here.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.CI
            End Function

            ''' <summary>
            ''' gCNI and gIN declare nested classes of the same name with the same body, so a change
            ''' here has to be repeated in both.
            ''' </summary>
            <Serializable()>
            Public Class gBWAdjustmentFactor

                <DisplayName("Provided BW Adjustment Factor")> <[ReadOnly](True)> <Description("Provided Bandwidth adjustment factor (dB).")>
                Public Property ProvidedBWAdjustmentFactor As String
                <DisplayName("Calculated BW Adjustment Factor")> <[ReadOnly](True)> <Description("Calculated Bandwidth adjustment factor (dB).")>
                Public Property CalculatedBWAdjustmentFactor As String
                ''' <summary>
                ''' Kept so that ToString can read the effective factor when the grid draws the row.
                ''' </summary>
                Private result As Coordination.CI.Result

                Public Sub New(_result As Coordination.CI.Result)
                    result = _result
                    ' A provided factor appears only when the result carries one; otherwise
                    ' "(none)" is shown. The calculated factor is shown in every case.
                    If result.BWAdjustmentFactor.HasValue Then
                        Me.ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString
                    Else : Me.ProvidedBWAdjustmentFactor = "(none)"
                    End If
                    Me.CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString
                End Sub

                ''' <summary>
                ''' Shows the result's effective BandwidthAdjustmentFactor. Whether that is the
                ''' provided or the calculated value is decided inside the result, not here.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString
                End Function
            End Class
        End Class

        ''' <summary>
        ''' Compares the filed C/N with the calculated one; the collapsed row shows the effective
        ''' C/N.
        ''' </summary>
        <Serializable()>
        Public Class gCN
            <DisplayName("Filed C/N")> <[ReadOnly](True)> <Description("Filed C/N (dB).")>
            Public Property ProvidedCN As String
            <DisplayName("Calculated C/N")> <[ReadOnly](True)> <Description("Calculated C/N (dB).")>
            Public Property CalculatedCN As String
            ''' <summary>
            ''' Kept for ToString, which reads CoverN each time it is called.
            ''' </summary>
            Private result As Coordination.CI.Result

            Public Sub New(_result As Coordination.CI.Result)
                result = _result
                ' vCN is the filed value; when it is Nothing the row reads "(none)".
                If result.vCN.HasValue Then
                    Me.ProvidedCN = Math.Round(result.vCN.Value, 2).ToString
                Else : Me.ProvidedCN = "(none)"
                End If
                Me.CalculatedCN = Math.Round(result.CoverN_Calculated, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                ' Effective C/N, rounded to two decimals at call time.
                Return Math.Round(result.CoverN, 2).ToString
            End Function
        End Class

        ''' <summary>
        ''' The row shows the margin, and expanding it shows the required C/I that the margin
        ''' depends on.
        ''' </summary>
        <Serializable()>
        Public Class gMargin
            <DisplayName("Required C/I")> <[ReadOnly](True)> <Description("Required C/I (dB).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property RequiredCI As gRequiredCI
            Private result As Coordination.CI.Result

            ''' <summary>
            ''' The gRequiredCI child is built from the same result, so parent and child always
            ''' describe one calculation.
            ''' </summary>
            Public Sub New(_result As Coordination.CI.Result)
                result = _result
                Me.RequiredCI = New gRequiredCI(result)
            End Sub

            Public Overrides Function ToString() As String
                ' Margin is rounded on each call, so it follows the current state of the kept
                ' result.
                Return Math.Round(result.Margin, 2).ToString
            End Function

            ''' <summary>
            ''' Splits the required C/I into a provided value and a calculated value.
            ''' </summary>
            <Serializable()>
            Public Class gRequiredCI
                <DisplayName("Provided Required C/I")> <[ReadOnly](True)> <Description("Provided required C/I (dB).")>
                Public Property ProvidedRequiredCI As String
                <DisplayName("Calculated Required C/I")> <[ReadOnly](True)> <Description("Calculated required C/I (dB).")>
                Public Property CalculatedRequiredCI As String
                Private result As Coordination.CI.Result

                Public Sub New(_result As Coordination.CI.Result)
                    result = _result
                    ' A provided required C/I appears only when the result has one; otherwise
                    ' "(none)" is shown.
                    If result.RequiredCI.HasValue Then
                        Me.ProvidedRequiredCI = Math.Round(result.RequiredCI.Value, 2).ToString
                    Else : Me.ProvidedRequiredCI = "(none)"
                    End If
                    ' The calculated requirement is always shown, even when a provided value
                    ' exists.
                    Me.CalculatedRequiredCI = Math.Round(result.CIRequired_Calculated, 2).ToString
                End Sub

                Public Overrides Function ToString() As String
                    ' Effective required C/I, which the result chooses between the provided and
                    ' calculated values.
                    Return Math.Round(result.CIRequired, 2).ToString
                End Function
            End Class
        End Class

        ''' <summary>
        ''' The Co/Io counterpart of gCI. It has no bandwidth adjustment child, so its parts are
        ''' only the basic value and the additional isolation.
        ''' </summary>
        <Serializable()>
        Public Class gC0I0
            <DisplayName("Co/Io Basic")> <[ReadOnly](True)> <Description("Basic Co/Io (dB).")>
            Public Property C0I0_Basic As String
            <DisplayName("Additional Isolation")> <[ReadOnly](True)> <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation As String
            <DisplayName("Co/Io")> <[ReadOnly](True)> <Description("Co/Io (dB).")>
            Public Property C0I0 As String

            ''' <summary>
            ''' Same order of steps as gCI: basic value, isolation with a "0" fallback, then the
            ''' final value read from the result.
            ''' </summary>
            Public Sub New(result As Coordination.CI.Result)
                Me.C0I0_Basic = Math.Round(result.C0overI0_Basic, 2).ToString
                If (result.AdditionalIsolation.HasValue) Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else : Me.AdditionalIsolation = 0.ToString
                End If
                Me.C0I0 = Math.Round(result.C0overI0, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                ' Fixed string from construction.
                Return Me.C0I0
            End Function
        End Class

        ''' <summary>
        ''' C/(N+I) with no basic value; its parts are only the bandwidth adjustment and the
        ''' additional isolation.
        ''' </summary>
        <Serializable()>
        Public Class gCNI
            <DisplayName("BW Adjustment Factor")> <[ReadOnly](True)> <Description("Bandwidth adjustment factor (dB).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property BWAdjustmentFactor As gBWAdjustmentFactor
            <DisplayName("Additional Isolation")> <[ReadOnly](True)> <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation As String
            <DisplayName("C/(N+I)")> <[ReadOnly](True)> <Description("C/(N+I) (dB).")>
            Public Property CNI As String

            ''' <summary>
            ''' The child factor object is built first from the same result, then the isolation with
            ''' a "0" fallback, then the final C/(N+I).
            ''' </summary>
            Public Sub New(result As Coordination.CI.Result)
                Me.BWAdjustmentFactor = New gBWAdjustmentFactor(result)
                If (result.AdditionalIsolation.HasValue) Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else : Me.AdditionalIsolation = 0.ToString
                End If
                Me.CNI = Math.Round(result.CoverNPlusI, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                ' Fixed string from construction, unlike the child's ToString, which reads the
                ' result at call time.
                Return Me.CNI
            End Function

            ''' <summary>
            ''' Same body as gCI.gBWAdjustmentFactor and gIN.gBWAdjustmentFactor; keep all three in
            ''' step.
            ''' </summary>
            <Serializable()>
            Public Class gBWAdjustmentFactor

                <DisplayName("Provided BW Adjustment Factor")> <[ReadOnly](True)> <Description("Provided Bandwidth adjustment factor (dB).")>
                Public Property ProvidedBWAdjustmentFactor As String
                <DisplayName("Calculated BW Adjustment Factor")> <[ReadOnly](True)> <Description("Calculated Bandwidth adjustment factor (dB).")>
                Public Property CalculatedBWAdjustmentFactor As String
                Private result As Coordination.CI.Result

                Public Sub New(_result As Coordination.CI.Result)
                    result = _result
                    If result.BWAdjustmentFactor.HasValue Then
                        Me.ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString
                    Else : Me.ProvidedBWAdjustmentFactor = "(none)"
                    End If
                    ' Always filled in, whether or not a provided factor exists.
                    Me.CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString
                End Sub

                Public Overrides Function ToString() As String
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString
                End Function
            End Class
        End Class

        ''' <summary>
        ''' Co/(No+Io). Its expandable child shows Co/No, and the isolation row falls back to "0".
        ''' </summary>
        <Serializable()>
        Public Class gC0N0I0
            <DisplayName("Co/No")> <[ReadOnly](True)> <Description("Co/No (dB).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property C0N0 As gC0N0
            <DisplayName("Additional Isolation")> <[ReadOnly](True)> <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation As String
            <DisplayName("Co/(No+Io)")> <[ReadOnly](True)> <Description("Co/(No+Io) (dB).")>
            Public Property C0N0I0 As String

            Public Sub New(result As Coordination.CI.Result)
                ' The child is built from the same result before the final value is taken, so both
                ' read one calculation.
                Me.C0N0 = New gC0N0(result)
                If (result.AdditionalIsolation.HasValue) Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else : Me.AdditionalIsolation = 0.ToString
                End If
                ' The final Co/(No+Io) is read directly from the result.
                Me.C0N0I0 = Math.Round(result.C0overN0PlusI0, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                Return Me.C0N0I0
            End Function

            ''' <summary>
            ''' Shows the filed C/N from vCN next to the calculated Co/No. The row itself shows the
            ''' effective C0overN0.
            ''' </summary>
            <Serializable()>
            Public Class gC0N0
                <DisplayName("Filed C/N")> <[ReadOnly](True)> <Description("Filed C/N (dB).")>
                Public Property ProvidedCN As String
                <DisplayName("Calculated Co/No")> <[ReadOnly](True)> <Description("Calculated Co/No (dB).")>
                Public Property CalculatedCN As String
                Private result As Coordination.CI.Result

                Public Sub New(_result As Coordination.CI.Result)
                    result = _result
                    ' Same test as in gCN: Nothing in vCN gives "(none)".
                    If result.vCN.HasValue Then
                        Me.ProvidedCN = Math.Round(result.vCN.Value, 2).ToString
                    Else : Me.ProvidedCN = "(none)"
                    End If
                    ' The calculated value comes from C0overN0_Calculated, not from
                    ' CoverN_Calculated.
                    Me.CalculatedCN = Math.Round(result.C0overN0_Calculated, 2).ToString
                End Sub

                Public Overrides Function ToString() As String
                    Return Math.Round(result.C0overN0, 2).ToString
                End Function
            End Class
        End Class

        ''' <summary>
        ''' I/N, built from a basic value, a bandwidth adjustment child and the additional
        ''' isolation, plus the final value from the result.
        ''' </summary>
        <Serializable()>
        Public Class gIN
            <DisplayName("I/N Basic")> <[ReadOnly](True)> <Description("Basic I/N (dB).")>
            Public Property IN_Basic As String
            <DisplayName("BW Adjustment Factor")> <[ReadOnly](True)> <Description("Bandwidth adjustment factor (dB).")>
            <TypeConverterAttribute(GetType(gExpandableObjectConverter))>
            Public Property BWAdjustmentFactor As gBWAdjustmentFactor
            <DisplayName("Additional Isolation")> <[ReadOnly](True)> <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation As String
            <DisplayName("I/N")> <[ReadOnly](True)> <Description("I/N (dB).")>
            Public Property INValue As String

            Public Sub New(result As Coordination.CI.Result)
                ' Basic I/N before any adjustment or isolation.
                Me.IN_Basic = Math.Round(result.IoverN_Basic, 2).ToString
                Me.BWAdjustmentFactor = New gBWAdjustmentFactor(result)
                If (result.AdditionalIsolation.HasValue) Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else : Me.AdditionalIsolation = 0.ToString
                End If
                ' Final I/N read from the result, so it may differ by rounding from the parts
                ' shown above it.
                Me.INValue = Math.Round(result.IoverN, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                Return Me.INValue
            End Function

            ''' <summary>
            ''' Same body as the two other gBWAdjustmentFactor classes; a change in one needs the
            ''' same change in the others.
            ''' </summary>
            <Serializable()>
            Public Class gBWAdjustmentFactor

                <DisplayName("Provided BW Adjustment Factor")> <[ReadOnly](True)> <Description("Provided Bandwidth adjustment factor (dB).")>
                Public Property ProvidedBWAdjustmentFactor As String
                <DisplayName("Calculated BW Adjustment Factor")> <[ReadOnly](True)> <Description("Calculated Bandwidth adjustment factor (dB).")>
                Public Property CalculatedBWAdjustmentFactor As String
                Private result As Coordination.CI.Result

                Public Sub New(_result As Coordination.CI.Result)
                    result = _result
                    ' Missing provided factor shows as "(none)".
                    If result.BWAdjustmentFactor.HasValue Then
                        Me.ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString
                    Else : Me.ProvidedBWAdjustmentFactor = "(none)"
                    End If
                    Me.CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString
                End Sub

                Public Overrides Function ToString() As String
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString
                End Function
            End Class
        End Class

        ''' <summary>
        ''' Io/No with its basic value and additional isolation, plus ΔT/T, which is shown as a
        ''' separate row.
        ''' </summary>
        <Serializable()>
        Public Class gI0N0
            <DisplayName("Io/No Basic")> <[ReadOnly](True)> <Description("Basic Io/No (dB).")>
            Public Property I0N0_Basic As String
            <DisplayName("Additional Isolation")> <[ReadOnly](True)> <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation As String
            <DisplayName("Io/No")> <[ReadOnly](True)> <Description("Io/No (dB).")>
            Public Property I0N0 As String
            <DisplayName("ΔT/T")> <[ReadOnly](True)> <Description("ΔT/T (%).")>
            Public Property DTT As String

            Public Sub New(result As Coordination.CI.Result)
                Me.I0N0_Basic = Math.Round(result.I0overN0_Basic, 2).ToString
                ' Same "0" fallback for missing isolation as in the other metric classes.
                If (result.AdditionalIsolation.HasValue) Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else : Me.AdditionalIsolation = 0.ToString
                End If
                Me.I0N0 = Math.Round(result.I0overN0, 2).ToString
                ' ΔT/T is a percentage by its description, rounded like the dB values but not used
                ' by ToString.
                Me.DTT = Math.Round(result.DToverT, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                ' The collapsed row shows Io/No, not ΔT/T.
                Return Me.I0N0
            End Function
        End Class
    End Class
#End Region

End Class
