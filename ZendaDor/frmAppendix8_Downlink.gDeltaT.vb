' Turns one Appendix8 downlink result into a display object that shows each term of the ΔT
' calculation. The constructor is the only code that fills it: it copies rounded values from the
' result into three nested serializable objects (EIRP density, free-space loss and receive gain),
' and converts ratio values to dB. Each nested class overrides ToString, so a property-browsing
' view shows a summary value on the collapsed row, with the attributed properties beneath it. All
' the properties are marked read-only for display.
Imports ZendaDor.ExcelFunctions
Imports ZendaDor.Coordination
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmAppendix8_Downlink
    Inherits ZendaDor.frmDock
    Implements ZendaDor.frmDockInterface


    Partial Public Class gResult

        Partial Public Class gDeltaT
            ''' <summary>
            ''' Holds ΔT in dB, already rounded to two decimals by the constructor.
            ''' </summary>
            Private _DeltaT As Single


            ''' <summary>
            ''' These attributes set the label, the read-only state and the help text used by
            ''' System.ComponentModel-aware views such as a PropertyGrid.
            ''' </summary>
            <System.ComponentModel.DisplayName("ΔT")>
            <System.ComponentModel.ReadOnly(True)>
            <System.ComponentModel.Description("Calculated ΔT (dB).")>
            Public Property DeltaT As Single
                Get
                    Return _DeltaT
                End Get
                Set(value As Single)
                    _DeltaT = value
                End Set
            End Property

            ''' <summary>
            ''' The text shown for this object comes from the stored result's DeltaT, rounded to two
            ''' places.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Math.Round(result.DeltaT, 2).ToString
            End Function

            ''' <summary>
            ''' _freq is copied to FSL.Frequency unchanged; every other value comes from _result.
            ''' </summary>
            Public Sub New(_result As Appendix8.Result, _freq As Single)
                result = _result

                ' EIRP density is split into PSD and gain so both terms stay visible;
                ' dEIRPd.ToString adds them back together.
                TransmitEIRPd = New dEIRPd
                TransmitEIRPd.TransmitPSD = Math.Round(result.iPSD, 2)
                TransmitEIRPd.TransmitGain = Math.Round(result.iTransmitGain, 2)

                FSL = New dFSL
                FSL.PathLength = Math.Round(result.PathLength, 2)
                FSL.Frequency = _freq
                FSL.FSL = Math.Round(result.FSL, 2)

                ReceiveGain = New dReceiveGain

                ReceiveGain.receiveGain = Math.Round(result.vReceiveGain, 2)
                ' A missing topocentric angle is shown as the text (none), which is why
                ' TopocentricAngle is a String.
                If result.topoAngle.HasValue Then
                    ReceiveGain.TopocentricAngle = Math.Round(result.topoAngle.Value, 2).ToString
                Else
                    ReceiveGain.TopocentricAngle = "(none)"
                End If

                ' Linear values become dB through 10·log10 and rounding, so a linear 2 becomes
                ' 3.01; an input of zero gives negative infinity and a negative input gives NaN.
                k = Math.Round(10 * Math.Log10(Coordination.Appendix8.Result.k), 2)

                ' For example, a polIsolation of 0.5 gives 10·log10(0.5) = -3.0103, which rounds
                ' to -3.01.
                PolIsolation = Math.Round(10 * Math.Log10(result.polIsolation), 2)

                ' DeltaT is read from the _result parameter, the same object that was just
                ' assigned to result.
                DeltaT = Math.Round(10 * Math.Log10(_result.DeltaT), 2)
            End Sub

            <System.Serializable()>
            Public Class dEIRPd
                Private _TransmitPSD As Single
                Private _TransmitGain As Single

                <System.ComponentModel.DisplayName("Transmit PSD")>
                <System.ComponentModel.ReadOnly(True)>
                <System.ComponentModel.Description("Downlink transmit psd (dBW/Hz).")>
                Public Property TransmitPSD As Single
                    Get
                        Return _TransmitPSD
                    End Get
                    Set(value As Single)
                        _TransmitPSD = value
                    End Set
                End Property

                <System.ComponentModel.DisplayName("Transmit Gain")>
                <System.ComponentModel.ReadOnly(True)>
                <System.ComponentModel.Description("Downlink Satellite Gain at Earth Station Location.")>
                Public Property TransmitGain As Single
                    Get
                        Return _TransmitGain
                    End Get
                    Set(value As Single)
                        _TransmitGain = value
                    End Set
                End Property

                Public Overrides Function ToString() As String
                    ' Adding the dB terms gives the EIRP density, e.g. -40.5 + 30.25 = -10.25.
                    ' CDbl makes the call use the Double overload of Math.Round.
                    Return Math.Round(CDbl(TransmitPSD + TransmitGain), 2).ToString
                End Function
            End Class

            <Serializable()>
            Public Class dReceiveGain
                Private _TopocentricAngle As String
                ''' <summary>
                ''' Because this is a field and not a property, property-based views don't list it
                ''' as a row; it appears only through ToString.
                ''' </summary>
                Public receiveGain As Single

                <System.ComponentModel.DisplayName("Off-Axis Angle")>
                <System.ComponentModel.ReadOnly(True)>
                <System.ComponentModel.Description("Off-Axis Angle/Topocentric Angle (deg).")>
                Public Property TopocentricAngle As String
                    Get
                        Return _TopocentricAngle
                    End Get
                    Set(value As String)
                        _TopocentricAngle = value
                    End Set
                End Property

                Public Overrides Function ToString() As String
                    ' This value was already rounded to two places by the gDeltaT constructor.
                    Return receiveGain.ToString()
                End Function
            End Class

            <System.Serializable()>
            Public Class dFSL
                Private _PathLength As Single
                Private _Frequency As Single
                ''' <summary>
                ''' As a plain field, the loss value appears only as the summary from ToString,
                ''' above its inputs path length and frequency.
                ''' </summary>
                Public FSL As Single

                <System.ComponentModel.DisplayName("Path Length")>
                <System.ComponentModel.ReadOnly(True)>
                <System.ComponentModel.Description("Path Length (km).")>
                Public Property PathLength As Single
                    Get
                        Return _PathLength
                    End Get
                    Set(value As Single)
                        _PathLength = value
                    End Set
                End Property

                ''' <summary>
                ''' Frequency is the only value stored without rounding, exactly as it was passed to
                ''' the constructor.
                ''' </summary>
                <System.ComponentModel.DisplayName("Frequency")>
                <System.ComponentModel.ReadOnly(True)>
                <System.ComponentModel.Description("Frequency (MHz).")>
                Public Property Frequency As Single
                    Get
                        Return _Frequency
                    End Get
                    Set(value As Single)
                        _Frequency = value
                    End Set
                End Property

                Public Overrides Function ToString() As String
                    ' The ToString text is not rounded again, since the constructor already
                    ' rounded FSL.
                    Return FSL.ToString()
                End Function
            End Class
        End Class
    End Class
End Class
