’***************************************************************************************************************************************************************
'Draft ITU-R CI.[CEI_ECHELLE]    
'             Sharing between non-geostationary satellite orbit (non-GSO) space stations operating in the fixed-satellite service (space-to-Earth)   AND 
'             geostationary-satellite orbit (GSO) earth stations in the fixed-satellite service or Geostationary-Satellite 
'             Orbit/Non-Geostationary-Satellite Orbit systems in the mobile-satellite service (space-to-Earth) 
'***************************************************************************************************************************************************************
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WeifenLuo.WinFormsUI.Docking
Imports ZendaDor.Coordination.CI
Imports System.Security.Policy

Partial Public Class frmCI_Bi
    Inherits frmDock
    ' Result class
    Partial Class gResult
        ' C0/(N0+I0) class
        Partial Class gC0N0I0

            ''' <summary>
            ''' Holds a nested object rather than a string, so the expandable converter lets the
            ''' property grid open it to show the filed and calculated Co/No; the collapsed row
            ''' shows that object's ToString text.
            ''' </summary>
            <DisplayName("Co/No")> _
            <Description("Co/No (dB).")> _
            <[ReadOnly](True)> _
            <TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property C0N0() As gC0N0
                Get
                    Return _C0N0
                End Get
                Set(ByVal value As gC0N0)
                    _C0N0 = value
                End Set
            End Property

            ''' <summary>
            ''' Kept as text already rounded to two decimals. Reads "0" when the result carries no
            ''' additional isolation, so a missing value and a real zero look the same here.
            ''' </summary>
            <DisplayName("Additional Isolation")> _
            <Description("Additional Isolation (dB).")> _
            <[ReadOnly](True)> _
            Public Property AdditionalIsolation() As String
                Get
                    Return _AdditionalIsolation
                End Get
                Set(ByVal value As String)
                    _AdditionalIsolation = value
                End Set
            End Property

            ''' <summary>
            ''' ReadOnly(True) only stops editing in the property grid. Code can still assign this
            ''' setter, as the constructor does.
            ''' </summary>
            <DisplayName("Co/(No+Io)")> _
            <Description("Co/(No+Io) (dB).")> _
            <[ReadOnly](True)> _
            Public Property C0N0I0() As String
                Get
                    Return _C0N0I0
                End Get
                Set(ByVal value As String)
                    _C0N0I0 = value
                End Set
            End Property

            ''' <summary>
            ''' Turns the result into display strings once, at construction. Later changes to the
            ''' result are not picked up here; only gC0N0.ToString reads its result again.
            ''' </summary>
            Sub New(ByVal result As Coordination.CI.Result)
                ' compute the values
                Me.C0N0 = New gC0N0(result)
                If result.AdditionalIsolation Is Nothing Then
                    Me.AdditionalIsolation = (0).ToString
                Else
                    ' Math.Round with two digits uses banker's rounding, so 0.125 becomes "0.12"
                    ' and 0.375 becomes "0.38". ToString follows the current culture, so the
                    ' decimal separator may be a comma.
                    Me.AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                End If
                Me.C0N0I0 = Math.Round(result.C0overN0PlusI0, 2).ToString
            End Sub

            ''' <summary>
            ''' The property grid shows this text as the summary when this object sits collapsed
            ''' under a parent row.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.C0N0I0
            End Function

            ' C0/N0 class
            <Serializable()> Class gC0N0
                ''' <summary>
                ''' Keeps a reference to the source result so that ToString can read C0overN0 when
                ''' it is called, not only when the object is built.
                ''' </summary>
                Private result As Coordination.CI.Result

                <DisplayName("Filed C/N")> _
                <Description("Filed C/N (dB).")> _
                <[ReadOnly](True)> _
                Public Property ProvidedCN() As String

                <DisplayName("Calculated Co/No")> _
                <Description("Calculated Co/No (dB).")> _
                <[ReadOnly](True)> _
                Public Property CalculatedCN() As String

                ''' <summary>
                ''' Fills both display strings from the result. The filed value is optional; the
                ''' calculated one is always present.
                ''' </summary>
                Sub New(ByVal _result As Coordination.CI.Result)
                    result = _result
                    ' compute the values
                    If result.vCN Is Nothing Then
                        ' "(none)" marks a missing filed C/N, unlike AdditionalIsolation, which
                        ' falls back to "0".
                        Me.ProvidedCN = "(none)"
                    Else
                        Me.ProvidedCN = Math.Round(result.vCN.Value, 2).ToString
                    End If
                    Me.CalculatedCN = Math.Round(result.C0overN0_Calculated, 2).ToString
                End Sub

                Public Overrides Function ToString() As String
                    ' The summary comes from result.C0overN0, which is neither of the two child
                    ' values shown. So the collapsed row can differ from both Filed C/N and
                    ' Calculated Co/No.
                    Return Math.Round(Me.result.C0overN0, 2).ToString
                End Function
            End Class
        End Class

        ' I/N class
        <Serializable()> Class gIN
            ''' <summary>
            ''' Follows the same pattern as gC0N0I0. Each value is rounded to two decimals and
            ''' turned into text, and the bandwidth factor is wrapped as an expandable child object.
            ''' </summary>
            Sub New(ByVal result As Coordination.CI.Result)
                ' compute the values
                Me.IN_Basic = Math.Round(result.IoverN_Basic, 2).ToString
                Me.BWAdjustmentFactor = New gBWAdjustmentFactor(result)
                If result.AdditionalIsolation Is Nothing Then
                    Me.AdditionalIsolation = (0).ToString
                Else
                    Me.AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                End If
                Me.INValue = Math.Round(result.IoverN, 2).ToString
            End Sub
            <DisplayName("I/N Basic")> _
            <Description("Basic I/N (dB).")> _
            <[ReadOnly](True)> _
            Public Property IN_Basic() As String

            ' BW adjustment factor class
            <Serializable()> Class gBWAdjustmentFactor
                ''' <summary>
                ''' Holds a reference to the result so that ToString can report
                ''' BandwidthAdjustmentFactor, the value actually used, and not the provided or
                ''' calculated one shown below it.
                ''' </summary>
                Private result As Coordination.CI.Result
                Sub New(ByVal _result As Coordination.CI.Result)
                    result = _result
                    ' compute the values
                    If result.BWAdjustmentFactor Is Nothing Then
                        ' A missing provided factor shows as "(none)" so it is not mistaken for 0
                        ' dB.
                        Me.ProvidedBWAdjustmentFactor = "(none)"
                    Else
                        Me.ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString
                    End If
                    Me.CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString

                End Sub

                <DisplayName("Provided BW Adjustment Factor")> _
                <Description("Provided Bandwidth adjustment factor (dB).")> _
                <[ReadOnly](True)> _
                Public Property ProvidedBWAdjustmentFactor() As String

                <DisplayName("Calculated BW Adjustment Factor")> _
                <Description("Calculated Bandwidth adjustment factor (dB).")> _
                <[ReadOnly](True)> _
                Public Property CalculatedBWAdjustmentFactor() As String

                Public Overrides Function ToString() As String
                    ' Rounded when called, so it reflects the result's current value rather than a
                    ' value captured in the constructor.
                    Return Math.Round(Me.result.BandwidthAdjustmentFactor, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' The expandable converter exposes the provided and calculated factors as child rows
            ''' under this one.
            ''' </summary>
            <DisplayName("BW Adjustment Factor")> _
            <Description("Bandwidth adjustment factor (dB).")> _
            <[ReadOnly](True)> _
            <TypeConverter(GetType(gExpandableObjectConverter))> _
            Public Property BWAdjustmentFactor() As gBWAdjustmentFactor

            <DisplayName("Additional Isolation")> _
            <Description("Additional Isolation (dB).")> _
            <[ReadOnly](True)> _
            Public Property AdditionalIsolation() As String

            <DisplayName("I/N")> _
            <Description("I/N (dB).")> _
            <[ReadOnly](True)> _
            Public Property INValue() As String

            ''' <summary>
            ''' Returns the already rounded I/N string, so the collapsed row in the parent grid
            ''' shows the final I/N.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.INValue
            End Function
        End Class

        ' I0/N0 class
        <Serializable()> Class gI0N0
            <DisplayName("Io/No Basic")> _
            <Description("Basic Io/No (dB).")> _
            <[ReadOnly](True)> _
            Public Property I0N0_Basic() As String

            <DisplayName("Additional Isolation")> _
            <Description("Additional Isolation (dB).")> _
            <[ReadOnly](True)> _
            Public Property AdditionalIsolation() As String

            <DisplayName("Io/No")> _
            <Description("Io/No (dB).")> _
            <[ReadOnly](True)> _
            Public Property I0N0() As String

            ''' <summary>
            ''' Shown as a percentage, taken from result.DToverT with two decimals. It is not in dB
            ''' like its neighbours.
            ''' </summary>
            <DisplayName("ΔT/T")> _
            <Description("ΔT/T (%).")> _
            <[ReadOnly](True)> _
            Public Property DTT() As String

            ''' <summary>
            ''' Every field is captured as text at construction. The Nothing check on
            ''' AdditionalIsolation gives "0" when there is no value.
            ''' </summary>
            Sub New(ByVal result As Coordination.CI.Result)
                ' compute the values
                Me.I0N0_Basic = Math.Round(result.I0overN0_Basic, 2).ToString
                If result.AdditionalIsolation Is Nothing Then
                    Me.AdditionalIsolation = (0).ToString
                Else
                    Me.AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                End If
                Me.I0N0 = Math.Round(result.I0overN0, 2).ToString
                Me.DTT = Math.Round(result.DToverT, 2).ToString
            End Sub

            Public Overrides Function ToString() As String
                Return Me.I0N0
            End Function
        End Class
    End Class

    ''' <summary>
    ''' Stored as a Byte. Each member's meaning depends on its explicit number, not its place in the
    ''' list: IoverN is 5 and I0overN0 is 6 even though they are declared the other way round, so
    ''' Enum.GetValues returns IoverN first.
    ''' </summary>
    Private Enum enumMetric As Byte
        ''' <summary> Margin. </summary>
        Margin = 0
        ''' <summary> C/I. </summary>
        CoverI = 1
        ''' <summary> C0/I0. </summary>
        C0overI0 = 2
        ''' <summary> C/(N+I). </summary>
        CoverNplusI = 3
        ''' <summary> C0/(N0+I0). </summary>
        C0overN0plusI0 = 4
        ''' <summary> Io/No. </summary>
        I0overN0 = 6
        ''' <summary> I/N. </summary>
        IoverN = 5

    End Enum
End Class
