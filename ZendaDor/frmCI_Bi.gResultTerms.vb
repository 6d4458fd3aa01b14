' Turns one Coordination.CI.Result into a tree of read-only display objects for a property grid.
' Each class copies chosen result values, rounded to two decimals, into public properties. Their
' DisplayName, Description and ReadOnly attributes supply the grid's labels, and members typed
' with gExpandableObjectConverter open into child rows. The collapsed text of each node comes from
' its ToString override, so a parent row shows a headline figure such as EIRP, path loss, C/I or
' margin, and its children show the inputs behind it. Missing optional values appear as "(none)",
' except additional isolation, which appears as "0".
Option Strict Off
Imports System
Imports WeifenLuo.WinFormsUI.Docking
Imports System.ComponentModel
Imports SourceGrid
Imports SourceGrid.Cells.Editors
Imports SourceGrid.Cells.Views
Imports SourceGrid.Cells
Imports System.Drawing.Design
Imports ZendaDor.WinForm.Utilities
Imports System.Data.SqlClient
Imports Common.ExportToExcel.Style._1997_2003
Imports ZendaDor.Database
Imports DataMinerWCFCilent.ProcessedAntennas.Models
Imports ZendaDor.DataMiner

Partial Public Class frmCI_Bi
    Inherits frmDock
    Implements frmDockInterface

    Partial Class gResult
        Partial Class gC
            Partial Public Class gEIRPd
                ''' <summary>
                ''' Reads the v-prefixed result fields, which the descriptions call uplink.
                ''' gI.gEIRPd has the same name but reads the i-prefixed downlink fields; they are
                ''' separate nested types, so a change to one does not reach the other.
                ''' </summary>
                <DisplayName("Transmit PSD")>
                <[ReadOnly](True)>
                <Description("Uplink transmit psd (dBW/Hz).")>
                Public Property TransmitPSD As String

                <DisplayName("Transmit Gain")>
                <[ReadOnly](True)>
                <Description("Uplink Earth Station Gain (dB).")>
                Public Property TransmitGain As String

                ''' <summary>
                ''' Both child values are turned into text once, here, while ToString reads the
                ''' stored result again on every call.
                ''' </summary>
                Public Sub New(_result As Coordination.CI.Result)
                    result = _result

                    TransmitPSD = Math.Round(result.vPSD, 2).ToString
                    TransmitGain = Math.Round(result.vTransmitGain, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    ' The summary is PSD plus gain in dB, rounded after adding. With vPSD 1.004
                    ' and vTransmitGain 1.004 the children show 1 and 1, but the summary shows
                    ' 2.01 (2.008 rounded), so the visible parts need not add up to the total.
                    Return Math.Round(result.vPSD + result.vTransmitGain, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' If a formatter that honours this attribute serializes the object, it includes the
            ''' private result field, so the result's type must be serializable too.
            ''' </summary>
            <Serializable()> _
            Public Class gFSL
                <DisplayName("Path Length")>
                <[ReadOnly](True)>
                <Description("Path Length (km).")>
                Public Property PathLength As String

                <DisplayName("Frequency")>
                <[ReadOnly](True)>
                <Description("Frequency (MHz).")>
                Public Property Frequency As String

                Private result As Coordination.CI.Result
                ''' <summary>
                ''' freq comes from the caller, not from the result, and is only displayed. The loss
                ''' summary in ToString comes from vFSL and is not recomputed from the shown path
                ''' length and frequency.
                ''' </summary>
                Public Sub New(_result As Coordination.CI.Result, freq As Single)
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
        Public Class gI
            <DisplayName("Transmit EIRP")>
            <[ReadOnly](True)>
            <Description("Downlink EIRP (dBW).")> _
             <TypeConverter(GetType(gExpandableObjectConverter))> _
             Public Property TransmitEIRP As gEIRP

            <DisplayName("Transmit EIRPd")> _
            <[ReadOnly](True)> _
            <Description("Downlink EIRP Density (dBW/Hz).")> _
             <TypeConverter(GetType(gExpandableObjectConverter))> _
             Public Property TransmitEIRPd As gEIRPd

            <DisplayName("Receive Gain")> _
            <[ReadOnly](True)> _
            <Description("Off-Axis Earth Station Gain (dB).")> _
             <TypeConverter(GetType(gExpandableObjectConverter))> _
             Public Property ReceiveGain As gReceiveGain

            <DisplayName("Free-Space Path Loss")> _
            <[ReadOnly](True)> _
            <Description("Free-Space Path Loss (dB).")> _
             <TypeConverter(GetType(gExpandableObjectConverter))> _
             Public Property FSL As gFSL

            <DisplayName("I")> _
            <[ReadOnly](True)> _
            <Description("I (dB).")> _
            Public Property I As Single
            <DisplayName("Io")> _
            <[ReadOnly](True)> _
            <Description("Io (dB).")> _
            Public Property I0 As Single
            Public Sub New(res As Coordination.CI.Result, freq As Single)
                TransmitEIRP = New gEIRP(res)
                TransmitEIRPd = New gEIRPd(res)
                ReceiveGain = New gReceiveGain(res)
                FSL = New gFSL(res, freq)

                ' Math.Round returns a Double here. Storing it in a Single property relies on
                ' Option Strict Off, which allows the implicit narrowing.
                Me.I = Math.Round(res.I, 2)
                Me.I0 = Math.Round(res.I0, 2)
            End Sub
            Public Overrides Function ToString() As String
                Return Me.I.ToString
            End Function
            ''' <summary>
            ''' EIRP in dBW is the sum of transmit power and satellite gain toward the earth
            ''' station, both in dB. For example, iPower 10.12 and iTransmitGain 35.46 give a
            ''' summary of 45.58.
            ''' </summary>
            <Serializable()>
            Public Class gEIRP
                <DisplayName("Transmit Power")>
                <[ReadOnly](True)>
                <Description("Downlink transmit power (dBW).")>
                Public Property TransmitPower As String

                <DisplayName("Transmit Gain")>
                <[ReadOnly](True)>
                <Description("Downlink Satellite Gain at Earth Station Location (dBi).")>
                Public Property TransmitGain As String

                Private result As Coordination.CI.Result
                Public Sub New(_result As Coordination.CI.Result)
                    result = _result

                    TransmitPower = Math.Round(result.iPower, 2).ToString
                    TransmitGain = Math.Round(result.iTransmitGain, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iPower + result.iTransmitGain, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' Same shape as gC.gEIRPd but reads iPSD. Both gEIRP and gEIRPd show iTransmitGain as
            ''' their gain child.
            ''' </summary>
            <Serializable()>
            Public Class gEIRPd
                <DisplayName("Transmit PSD")>
                <[ReadOnly](True)>
                <Description("Downlink transmit psd (dBW/Hz).")>
                Public Property TransmitPSD As String

                <DisplayName("Transmit Gain")>
                <[ReadOnly](True)>
                <Description("Downlink Satellite Gain at Earth Station Location (dBi).")>
                Public Property TransmitGain As String

                Private result As Coordination.CI.Result
                Public Sub New(_result As Coordination.CI.Result)
                    result = _result

                    TransmitPSD = Math.Round(result.iPSD, 2).ToString
                    TransmitGain = Math.Round(result.iTransmitGain, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iPSD + result.iTransmitGain, 2).ToString
                End Function
            End Class
            <Serializable()> _
            Public Class gReceiveGain

                <DisplayName("Off-Axis Angle")>
                <[ReadOnly](True)>
                <Description("Off-Axis Angle/Topocentric Angle (deg).")>
                Public Property OffAxisAngle As String
                ''' <summary>
                ''' Unlike the other classes, the stored result is a public field. The grid does not
                ''' list it, because it shows properties only. The row summary is iReceiveGain,
                ''' while the only child row is the off-axis angle taken from ESOffAxisAngle.
                ''' </summary>
                Public result As Coordination.CI.Result
                Public Sub New(_result As Coordination.CI.Result)
                    result = _result

                    OffAxisAngle = Math.Round(result.ESOffAxisAngle, 2).ToString

                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iReceiveGain, 2).ToString
                End Function
            End Class
            ''' <summary>
            ''' Reads iPathLength and iFSL, where gC.gFSL reads vPathLength and vFSL. The frequency
            ''' is passed in the same way in both.
            ''' </summary>
            <Serializable()> _
            Public Class gFSL
                <DisplayName("Path Length")> _
                <[ReadOnly](True)> _
                <Description("Path Length (km).")> _
                Public Property PathLength As String
                <DisplayName("Frequency")>
                <[ReadOnly](True)>
                <Description("Frequency (MHz).")>
                Public Property Frequency As String

                Private result As Coordination.CI.Result
                Public Sub New(_result As Coordination.CI.Result, freq As Single)
                    result = _result

                    PathLength = Math.Round(result.iPathLength, 2).ToString
                    Me.Frequency = Math.Round(freq, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.iFSL, 2).ToString
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Unlike most classes here, gCI keeps no result reference. Its summary is the CI text
        ''' fixed in the constructor, so every value it shows is a snapshot taken at construction.
        ''' </summary>
        <Serializable()> _
        Public Class gCI
            <DisplayName("C/I Basic")>
            <[ReadOnly](True)>
            <Description("Basic C/I (dB).")>
            Public Property CI_Basic As String
            <DisplayName("BW Adjustment Factor")> _
            <[ReadOnly](True)> _
            <Description("Bandwidth adjustment factor (dB).")> _
             <TypeConverter(GetType(gExpandableObjectConverter))> _
             Public Property BWAdjustmentFactor As gBWAdjustmentFactor

            <DisplayName("Additional Isolation")>
            <[ReadOnly](True)> _
            <Description("Additional Isolation (dB).")> _
            Public Property AdditionalIsolation As String
            <DisplayName("C/I")>
            <[ReadOnly](True)>
            <Description("C/I (dB).")>
            Public Property CI As String
            Public Sub New(result As Coordination.CI.Result)
                CI_Basic = Math.Round(result.CoverI_Basic, 2).ToString

                BWAdjustmentFactor = New gBWAdjustmentFactor(result)

                ' A missing isolation is shown as "0" rather than "(none)", so the grid shows an
                ' absent value the same as an entered zero.
                If result.AdditionalIsolation.HasValue Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else
                    AdditionalIsolation = 0.ToString
                End If

                CI = Math.Round(result.CoverI, 2).ToString
            End Sub
            Public Overrides Function ToString() As String
                Return CI
            End Function
            ''' <summary>
            ''' This type is identical to gCNI.gBWAdjustmentFactor but is a distinct nested type, so
            ''' edits must be made in both.
            ''' </summary>
            <Serializable()>
            Public Class gBWAdjustmentFactor
                <DisplayName("Provided BW Adjustment Factor")> _
                <[ReadOnly](True)> _
                <Description("Provided Bandwidth adjustment factor (dB).")> _
                    Public Property ProvidedBWAdjustmentFactor As String

                <DisplayName("Calculated BW Adjustment Factor")> _
                <[ReadOnly](True)> _
                <Description("Calculated Bandwidth adjustment factor (dB).")> _
                    Public Property CalculatedBWAdjustmentFactor As String
                Private result As Coordination.CI.Result
                Public Sub New(_result As Coordination.CI.Result)
                    result = _result

                    ' The provided factor is nullable and shows "(none)" when absent, while the
                    ' calculated factor is always shown. The summary reads
                    ' BandwidthAdjustmentFactor, a third result field separate from both children.
                    If result.BWAdjustmentFactor.HasValue Then
                        ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString
                    Else
                        ProvidedBWAdjustmentFactor = "(none)"
                    End If

                    CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Shows the filed C/N from the nullable vCN beside the calculated value. The collapsed row
        ''' shows CoverN, which is read from the stored result whenever ToString runs.
        ''' </summary>
        <Serializable()> _
        Public Class gCN
            <DisplayName("Filed C/N")> _
            <[ReadOnly](True)> _
            <Description("Filed C/N (dB).")> _
            Public Property ProvidedCN As String

            <DisplayName("Calculated C/N")> _
            <[ReadOnly](True)> _
            <Description("Calculated C/N (dB).")> _
                Public Property CalculatedCN As String
            Private result As Coordination.CI.Result
            Public Sub New(_result As Coordination.CI.Result)
                result = _result

                ' A provided C/N of zero still has a value and shows "0"; only a null shows
                ' "(none)".
                If result.vCN.HasValue Then
                    ProvidedCN = Math.Round(result.vCN.Value, 2).ToString
                Else
                    ProvidedCN = "(none)"
                End If

                CalculatedCN = Math.Round(result.CoverN_Calculated, 2).ToString
            End Sub
            Public Overrides Function ToString() As String
                Return Math.Round(result.CoverN, 2).ToString
            End Function
        End Class
        ''' <summary>
        ''' The only child row is the required C/I breakdown. The margin itself appears only as the
        ''' collapsed summary taken from result.Margin.
        ''' </summary>
        <Serializable()> _
        Public Class gMargin
            <DisplayName("Required C/I")>
            <[ReadOnly](True)>
            <Description("Required C/I (dB).")> _
             <TypeConverter(GetType(gExpandableObjectConverter))> _
             Public Property RequiredCI As gRequiredCI
            Private result As Coordination.CI.Result
            Public Sub New(_result As Coordination.CI.Result)
                result = _result

                ' The nested breakdown receives the same result this object stores, so the summary
                ' and its children describe one calculation.
                RequiredCI = New gRequiredCI(result)
            End Sub
            Public Overrides Function ToString() As String
                Return Math.Round(result.Margin, 2).ToString
            End Function
            ''' <summary>
            ''' The provided required C/I is nullable and shows "(none)" when absent. The summary
            ''' reads CIRequired, a field separate from both children.
            ''' </summary>
            <Serializable()> _
            Public Class gRequiredCI
                <DisplayName("Provided Required C/I")> _
                <[ReadOnly](True)> _
                <Description("Provided required C/I (dB).")> _
                Public Property ProvidedRequiredCI As String

                <DisplayName("Calculated Required C/I")> _
                <[ReadOnly](True)> _
                <Description("Calculated required C/I (dB).")> _
                Public Property CalculatedRequiredCI As String
                Private result As Coordination.CI.Result
                Public Sub New(_result As Coordination.CI.Result)
                    result = _result

                    If result.RequiredCI.HasValue Then
                        ProvidedRequiredCI = Math.Round(result.RequiredCI.Value, 2).ToString
                    Else
                        ProvidedRequiredCI = "(none)"
                    End If

                    CalculatedRequiredCI = Math.Round(result.CIRequired_Calculated, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.CIRequired, 2).ToString
                End Function
            End Class
        End Class
        ''' <summary>
        ''' Parallels gCI for the density ratio but has no bandwidth-adjustment child. Like gCI, it
        ''' holds no result reference, and its summary is the C0I0 text set in the constructor.
        ''' </summary>
        <Serializable()> _
        Public Class gC0I0
            <DisplayName("Co/Io Basic")>
            <[ReadOnly](True)>
            <Description("Basic Co/Io (dB).")>
            Public Property C0I0_Basic As String

            <DisplayName("Additional Isolation")>
            <[ReadOnly](True)>
            <Description("Additional Isolation (dB).")>
            Public Property AdditionalIsolation As String
            <DisplayName("Co/Io")>
            <[ReadOnly](True)>
            <Description("Co/Io (dB).")>
            Public Property C0I0 As String
            Public Sub New(result As Coordination.CI.Result)
                C0I0_Basic = Math.Round(result.C0overI0_Basic, 2).ToString

                ' Uses the same AdditionalIsolation field and the same "0" fallback as gCI and
                ' gCNI, so all three rows show the same isolation for one result.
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
        ''' <summary>
        ''' Has no basic-value row. It shows the bandwidth-adjustment breakdown and the isolation
        ''' beside the final C/(N+I) from CoverNPlusI, which is also the collapsed summary.
        ''' </summary>
        <Serializable()>
        Public Class gCNI
            <DisplayName("BW Adjustment Factor")> _
            <[ReadOnly](True)> _
            <Description("Bandwidth adjustment factor (dB).")> _
             <TypeConverter(GetType(gExpandableObjectConverter))> _
             Public Property BWAdjustmentFactor As gBWAdjustmentFactor

            <DisplayName("Additional Isolation")>
            <[ReadOnly](True)> _
            <Description("Additional Isolation (dB).")> _
            Public Property AdditionalIsolation As String
            <DisplayName("C/(N+I)")>
            <[ReadOnly](True)>
            <Description("C/(N+I) (dB).")>
            Public Property CNI As String
            Public Sub New(result As Coordination.CI.Result)
                ' The child node is this class's own gBWAdjustmentFactor, not gCI's, although both
                ' read the same three result fields.
                BWAdjustmentFactor = New gBWAdjustmentFactor(result)

                If result.AdditionalIsolation.HasValue Then
                    AdditionalIsolation = Math.Round(result.AdditionalIsolation.Value, 2).ToString
                Else
                    AdditionalIsolation = 0.ToString
                End If

                CNI = Math.Round(result.CoverNPlusI, 2).ToString
            End Sub
            Public Overrides Function ToString() As String
                Return CNI
            End Function
            ''' <summary>
            ''' Duplicate of gCI.gBWAdjustmentFactor. It reads BWAdjustmentFactor,
            ''' BandwidthAdjustmentFactor_Calculated and BandwidthAdjustmentFactor in the same way.
            ''' </summary>
            <Serializable()>
            Public Class gBWAdjustmentFactor
                <DisplayName("Provided BW Adjustment Factor")> _
                <[ReadOnly](True)> _
                <Description("Provided Bandwidth adjustment factor (dB).")> _
                    Public Property ProvidedBWAdjustmentFactor As String

                <DisplayName("Calculated BW Adjustment Factor")> _
                <[ReadOnly](True)> _
                <Description("Calculated Bandwidth adjustment factor (dB).")> _
                    Public Property CalculatedBWAdjustmentFactor As String
                Private result As Coordination.CI.Result
                Public Sub New(_result As Coordination.CI.Result)
                    result = _result

                    If result.BWAdjustmentFactor.HasValue Then
                        ProvidedBWAdjustmentFactor = Math.Round(result.BWAdjustmentFactor.Value, 2).ToString
                    Else
                        ProvidedBWAdjustmentFactor = "(none)"
                    End If

                    CalculatedBWAdjustmentFactor = Math.Round(result.BandwidthAdjustmentFactor_Calculated, 2).ToString
                End Sub
                Public Overrides Function ToString() As String
                    Return Math.Round(result.BandwidthAdjustmentFactor, 2).ToString
                End Function
            End Class
        End Class
        <Serializable()>
        Partial Public Class gC0N0I0
            ''' <summary>
            ''' These are private fields with no attributes, so the property grid lists none of
            ''' them; only public properties become rows.
            ''' </summary>
            Private _C0N0 As gC0N0
            Private _AdditionalIsolation As String
            Private _C0N0I0 As String
        End Class
    End Class
End Class
