' Builds a read-only view of an Appendix 8 uplink ΔT result for display in a property grid. The
' gDeltaT constructor takes a calculated Result and a frequency, copies values rounded to two
' decimals, and converts the linear k, polarisation isolation and ΔT ratios to decibels with
' 10·log10. Nested dEIRPd, dTransmitGain and dFSL objects group the values: each shows a headline
' number through ToString and its detail values as child properties. Every value is fixed at
' construction; nothing is recomputed when Result changes later.
Imports System.ComponentModel
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Appendix8

Partial Public Class frmAppendix8_Uplink
    Inherits frmDock
    Implements frmDockInterface
#Region "Class definition"
    ''' <summary>Class that holds the calculation results.</summary>
    Partial Public Class gResult
        ''' <summary>The DeltaT results.</summary>
        Partial Public Class gDeltaT

            ''' <summary>Free-Space Path Loss</summary>
            Private _FSL As dFSL

            ''' <summary>
            ''' PolIsolation, k, and DeltaT fields
            ''' </summary>
            Private _PolIsolation As Single, _k As Single, _DeltaT As Single

            ''' <summary>
            ''' Holds the path length, frequency and free-space loss, all set by the constructor;
            ''' the grid shows the loss as the row text and the other two as child rows.
            ''' </summary>
            <DisplayName("Free-Space Path Loss")>
            <System.ComponentModel.ReadOnly(True)>
            <Description("Free-Space Path Loss (dB).")>
            <System.ComponentModel.TypeConverter(GetType(gExpandableObjectConverter))>
            Public Property FSL As dFSL
                Get
                    Return _FSL
                End Get
                Set(value As dFSL)
                    _FSL = value
                End Set
            End Property

            ''' <summary>
            ''' Holds the value already converted to dB by the constructor, not the linear factor
            ''' from Result.
            ''' </summary>
            <DisplayName("Polarisation Isolation")>
            <System.ComponentModel.ReadOnly(True)>
            <Description("The Polarisation Isolation Factor.")>
            Public Property PolIsolation As Single
                Get
                    Return _PolIsolation
                End Get
                Set(value As Single)
                    _PolIsolation = value
                End Set
            End Property

            ''' <summary>
            ''' Holds 10·log10 of Result.k, rounded, so it can be added directly to other dB terms.
            ''' </summary>
            <DisplayName("k")>
            <System.ComponentModel.ReadOnly(True)>
            <Description("The Boltzmann constant.")>
            Public Property k As Single
                Get
                    Return _k
                End Get
                Set(value As Single)
                    _k = value
                End Set
            End Property

            <DisplayName("ΔT")>
            <System.ComponentModel.ReadOnly(True)>
            <Description("Calculated ΔT (dB).")>
            Public Property DeltaT As Single
                Get
                    Return _DeltaT
                End Get
                Set(value As Single)
                    _DeltaT = value
                End Set
            End Property

            ''' <summary>
            ''' Rounds the stored Result's DeltaT to two decimals for the collapsed row text,
            ''' reading Result rather than the _DeltaT field.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Math.Round(result.DeltaT, 2).ToString
            End Function

            ''' <summary>
            ''' Both the _Result argument and the result field refer to the same object, so the
            ''' reads below may use either one.
            ''' </summary>
            Public Sub New(_Result As Result, _freq As Single)
                result = _Result

                Me.TransmitEIRPd = New dEIRPd(result)
                Me.FSL = New dFSL()
                Me.FSL.PathLength = Math.Round(result.PathLength, 2)
                Me.FSL.Frequency = _freq
                Me.FSL.FSL = Math.Round(result.FSL, 2)
                Me.ReceiveGain = Math.Round(result.vReceiveGain, 2)
                ' A linear value of 0.5 becomes 10·log10(0.5) ≈ -3.0103, which is stored as -3.01.
                Me._k = Math.Round(10 * Math.Log10(Coordination.Appendix8.Result.k), 2)
                ' A factor of 1 gives 0 dB; a zero factor gives negative infinity and a negative
                ' one gives NaN, and Math.Round passes both through unchanged.
                Me._PolIsolation = Math.Round(10 * Math.Log10(result.polIsolation), 2)
                Me._DeltaT = Math.Round(10 * Math.Log10(_Result.DeltaT), 2)
            End Sub


            ''' <summary>Calculated Transmit EIRPd.</summary>
            <Serializable> Public Class dEIRPd
                ''' <summary>
                ''' The Result reference is kept so that ToString can read the unrounded PSD and
                ''' gain later.
                ''' </summary>
                Private _TransmitPSD As Single, _TransmitGain As dTransmitGain
                Private result As Result

                <DisplayName("Transmit PSD")>
                <System.ComponentModel.ReadOnly(True)>
                <Description("Uplink transmit psd (dBW/Hz).")>
                Public Property TransmitPSD As Single
                    Get
                        Return _TransmitPSD
                    End Get
                    Set(value As Single)
                        _TransmitPSD = value
                    End Set
                End Property

                <DisplayName("Transmit Gain")>
                <System.ComponentModel.ReadOnly(True)>
                <Description("Interferer Off-Axis Earth Station Gain toward Victim Satellite (dB).")>
                <System.ComponentModel.TypeConverter(GetType(gExpandableObjectConverter))>
                Public Property TransmitGain As dTransmitGain
                    Get
                        Return _TransmitGain
                    End Get
                    Set(value As dTransmitGain)
                        _TransmitGain = value
                    End Set
                End Property

                ''' <summary>
                ''' Copies the rounded PSD and transmit gain from the Result; the off-axis angle is
                ''' stored as text so that a missing value can be shown in words.
                ''' </summary>
                Public Sub New(_Result As Result)
                    result = _Result
                    TransmitPSD = Math.Round(result.iPSD, 2)
                    TransmitGain = New dTransmitGain()
                    TransmitGain.transmitGain = Math.Round(result.iTransmitGain, 2)
                    If (result.topoAngle.HasValue) Then
                        TransmitGain.TopocentricAngle = Math.Round(result.topoAngle.Value, 2).ToString
                    Else
                        ' Shown when the Result has no topocentric angle.
                        TransmitGain.TopocentricAngle = "(none)"
                    End If
                End Sub

                ''' <summary>
                ''' Adds the unrounded dB values before rounding, so the two can be summed as an
                ''' EIRP density; for example, -50.126 + 32.3 = -17.826, which is shown as -17.83.
                ''' </summary>
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iPSD + result.iTransmitGain, 2).ToString
                End Function

                <Serializable> Public Class dTransmitGain
                    <DisplayName("Off-Axis Angle")>
                    <System.ComponentModel.ReadOnly(True)>
                    <Description("Off-Axis/Topocentric Angle (deg).")>
                    Public Property TopocentricAngle As String
                    ''' <summary>
                    ''' This is a field, not a property, so the grid does not list it; it appears
                    ''' only as the row text through ToString.
                    ''' </summary>
                    Public transmitGain As Single

                    Public Overrides Function ToString() As String
                        Return transmitGain.ToString
                    End Function
                End Class

            End Class

            ''' <summary>Calculated Propagation Loss.</summary>
            <Serializable> Public Class dFSL
                <DisplayName("Path Length")>
                <System.ComponentModel.ReadOnly(True)>
                <Description("Path Length (km).")>
                Public Property PathLength As Single
                <DisplayName("Frequency")>
                <System.ComponentModel.ReadOnly(True)>
                <Description("Frequency (MHz).")>
                Public Property Frequency As Single
                ''' <summary>
                ''' This is a field, so the grid does not list it as a child row; its value appears
                ''' only as the row text through ToString.
                ''' </summary>
                Public FSL As Single
                Public Overrides Function ToString() As String
                    Return FSL.ToString
                End Function
            End Class
        End Class
    End Class
#End Region
End Class
