' Computes earth station antenna gain against off-axis angle from a selected reference pattern and
' a few nullable parameters. The type field selects the pattern. Gain first checks that the
' parameters the pattern needs are set (GainMaxNeeded, EfficiencyNeeded, DiameterNeeded), then
' dispatches to one private pattern function. Each pattern function derives a
' diameter-to-wavelength ratio from the maximum gain. lstGain samples Gain on a logarithmic angle
' grid, and ToCustom stores that sample in a Custom antenna. The nested converter gives the enum
' readable names for display and parsing.
Imports System.ComponentModel
Imports System.Globalization
Imports ZendaDor.Coordination


Namespace Antenna_EarthStation
    <Serializable()> Public Class BuiltIn
        Implements interfaceEarthStationAntenna

        ''' <summary>
        ''' Maximum gain in dBi, read by every pattern. Gain throws while it is Nothing, because
        ''' GainMaxNeeded returns True for every type.
        ''' </summary>
        Public sngGainMax As Single? = Nothing
        Public sngBeamWidth As Single? = Nothing
        ''' <summary>
        ''' Aperture efficiency as a fraction, e.g. 0.6. It is used only to derive the
        ''' diameter-to-wavelength ratio in the two REC patterns.
        ''' </summary>
        Public sngEfficiency As Single? = Nothing
        Public sngDiameter As Single? = Nothing

        ''' <summary>
        ''' Lets property grids and string parsing use the display names produced by
        ''' AntennaTypeConverter instead of the raw member names.
        ''' </summary>
        <TypeConverter(GetType(AntennaTypeConverter))>
        Public Enum typAntenna
            ND
            REC_S465_5
            REC_S580_6
            AP8_DEFAULT
        End Enum

        ''' <summary>
        ''' Gives the parameterless constructor the REC_S580_6 pattern with every parameter left as
        ''' Nothing.
        ''' </summary>
        Public type As typAntenna = typAntenna.REC_S580_6

        Public Sub New()

        End Sub

        Public Sub New(ByVal typ As typAntenna)

            type = typ

        End Sub

        ''' <summary>
        ''' Clone passes the fields back in this order, so adding a field means extending both this
        ''' signature and Clone.
        ''' </summary>
        Public Sub New(ByVal typ As typAntenna, ByVal _gainMax As Single?, Optional ByVal _beamwidth As Single? = Nothing, Optional ByVal _efficiency As Single? = Nothing, Optional ByVal _diameter As Single? = Nothing)

            type = typ
            sngGainMax = _gainMax
            sngBeamWidth = _beamwidth
            sngEfficiency = _efficiency
            sngDiameter = _diameter

        End Sub

        ''' <summary>
        ''' Maps each listed numeric code to a pattern. For any other code it returns False and
        ''' leaves type unchanged. No code selects AP8_DEFAULT.
        ''' </summary>
        Public Function ConstructFromITUCode(ByVal code As Integer) As Boolean

            Select Case code

                Case 41, 86, 274, 285, 541, 607, 608

                    type = typAntenna.ND

                Case 601, 602, 603, 604

                    type = typAntenna.REC_S465_5

                Case 376, 394, 605, 606

                    type = typAntenna.REC_S580_6

                Case Else

                    Return False

            End Select

            Return True

        End Function

        ''' <summary>
        ''' Gain relies on this to reject a missing maximum gain. Every pattern, including ND, reads
        ''' sngGainMax.Value.
        ''' </summary>
        Public Function GainMaxNeeded() As Boolean

            Return True

        End Function

        ''' <summary>
        ''' True only for the two REC patterns, whose diameter-to-wavelength ratio divides by
        ''' efficiency. An integer cast to typAntenna outside the enum reaches Case Else and throws.
        ''' </summary>
        Public Function EfficiencyNeeded() As Boolean

            Select Case type

                Case typAntenna.ND

                    Return False

                Case typAntenna.REC_S465_5

                    Return True

                Case typAntenna.REC_S580_6

                    Return True

                Case typAntenna.AP8_DEFAULT

                    Return False

                Case Else

                    Throw New Antenna_EarthStationException("Unknown earth station antenna type.")

            End Select

        End Function

        ''' <summary>
        ''' Returns False for every listed type, so Gain never demands a diameter. Unlisted values
        ''' throw.
        ''' </summary>
        Public Function DiameterNeeded() As Boolean

            Select Case type

                Case typAntenna.ND

                    Return False

                Case typAntenna.REC_S465_5

                    Return False

                Case typAntenna.REC_S580_6

                    Return False

                Case typAntenna.AP8_DEFAULT

                    Return False

                Case Else

                    Throw New Antenna_EarthStationException("Unknown earth station antenna type.")

            End Select

        End Function

        ''' <summary>
        ''' Like DiameterNeeded, this returns False for every listed type and throws for values
        ''' outside the enum.
        ''' </summary>
        Public Function BeamwidthNeeded() As Boolean

            Select Case type

                Case typAntenna.ND

                    Return False

                Case typAntenna.REC_S465_5

                    Return False

                Case typAntenna.REC_S580_6

                    Return False

                Case typAntenna.AP8_DEFAULT

                    Return False

                Case Else

                    Throw New Antenna_EarthStationException("Unknown earth station antenna type.")

            End Select

        End Function

        ''' <summary>
        ''' Two BuiltIn instances are equal when the type and all four nullable parameters match.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean

            If TypeOf (obj) Is BuiltIn Then

                Dim a As BuiltIn = CType(obj, BuiltIn)

                With a

                    ' Nullable Equals treats two Nothing values as equal and Nothing against a
                    ' value as unequal.
                    If Not .sngGainMax.Equals(sngGainMax) Then

                        Return False

                    ElseIf Not .type = type Then

                        Return False

                    ElseIf Not .sngBeamWidth.Equals(sngBeamWidth) Then

                        Return False

                    ElseIf Not .sngEfficiency.Equals(sngEfficiency) Then

                        Return False

                    ElseIf Not .sngDiameter.Equals(sngDiameter) Then

                        Return False

                    End If

                End With

                a = Nothing

                Return True

            End If

            ' For any other object the base comparison applies, which is reference equality unless
            ' a base class overrides it.
            Return MyBase.Equals(obj)

        End Function

        Public Function GainMax() As Single? Implements interfaceEarthStationAntenna.GainMax

            Return sngGainMax

        End Function

        ''' <summary>
        ''' Returns gain in dBi at the given off-axis angle in degrees. It can return Nothing when
        ''' the pattern function covers no region for the angle, for example above 180.
        ''' </summary>
        Public Function Gain(ByVal offaxisAngle As Single) As Single? Implements interfaceEarthStationAntenna.Gain

            If GainMaxNeeded() AndAlso Not sngGainMax.HasValue Then

                Throw New Antenna_EarthStationException("Required max gain value not specified for " & type.ToString & " earth station.")

            ElseIf offaxisAngle = 0 Then

                ' Boresight returns the stored maximum before the efficiency check, so Gain(0)
                ' succeeds even when efficiency is missing.
                Return sngGainMax

            Else

                If EfficiencyNeeded() AndAlso Not sngEfficiency.HasValue Then

                    Throw New Antenna_EarthStationException("Required efficiency value not specified for " & type.ToString & " earth station.")

                ElseIf DiameterNeeded() AndAlso Not sngDiameter.HasValue Then

                    Throw New Antenna_EarthStationException("Required diameter value not specified for " & type.ToString & " earth station.")

                Else

                    ' Each branch reads sngGainMax.Value (and the REC branches also read
                    ' sngEfficiency.Value), which the checks above guarantee are set.
                    Select Case type

                        Case typAntenna.ND

                            Return ND()

                        Case typAntenna.REC_S465_5

                            Return REC_S465_5_CO(offaxisAngle)

                        Case typAntenna.REC_S580_6

                            Return REC_S580_6_CO(offaxisAngle)

                        Case typAntenna.AP8_DEFAULT

                            Return AP8_DefaultES(offaxisAngle)

                        Case Else

                            Throw New Antenna_EarthStationException("Unknown antenna type")

                    End Select

                End If

            End If

        End Function

        ''' <summary>
        ''' Builds a gain curve: a point at 0 degrees, points spaced evenly in log10 of the angle
        ''' from min to max, then a point at max. Points where Gain returns Nothing are skipped.
        ''' </summary>
        Public Function lstGain(ByVal objProgress As IProgress(Of ProgressEventArgs), ByVal ct As System.Threading.CancellationToken,
                                Optional ByVal min As Single = 0.01, Optional ByVal max As Single = 180, Optional ByVal resolution As Integer = 100) As List(Of OffAxisGain) Implements interfaceEarthStationAntenna.lstGain

            lstGain = New List(Of OffAxisGain)

            Dim sngGain As Single?
            sngGain = Gain(0)
            If sngGain.HasValue Then lstGain.Add(New OffAxisGain(0, sngGain.Value))

            Dim logMin As Double = Math.Log10(min)
            Dim logMax As Double = Math.Log10(max)
            ' Throttles progress reports to about 100. At resolution 100 inc is 1 and every step
            ' reports; at 1000 inc is 10.
            Dim inc As Integer = Math.Max(1, CInt(resolution / 100))

            ' With the defaults, log runs from -2 to log10(180) ≈ 2.255 in steps of ≈ 0.0426,
            ' about 101 samples. Floating-point accumulation can drop the last step, so max is
            ' added again after the loop.
            For log As Double = logMin To logMax Step (logMax - logMin) / resolution

                If objProgress IsNot Nothing Then
                    ' Recovers the integer step number from log so the percentage reflects
                    ' position along the grid.
                    Dim stepIndex As Integer = CInt((log - logMin) * resolution / (logMax - logMin))
                    If stepIndex Mod inc = 0 Then objProgress.Report(New ProgressEventArgs(CInt(stepIndex * 100 / resolution), ""))
                End If

                Dim off_axis_angle As Single = CSng(10 ^ (log))

                sngGain = Gain(off_axis_angle)
                If sngGain.HasValue Then lstGain.Add(New OffAxisGain(off_axis_angle, sngGain.Value))

                ' Checked after each sample, so cancellation raises OperationCanceledException and
                ' discards the partial list.
                ct.ThrowIfCancellationRequested()

            Next

            sngGain = Gain(max)
            If sngGain.HasValue Then lstGain.Add(New OffAxisGain(max, sngGain.Value))

        End Function

        Public Overrides Function ToString() As String Implements interfaceEarthStationAntenna.ToString

            If sngGainMax.HasValue Then

                Return "Built In Antenna: " & type.ToString & " (" & Math.Round(CDbl(sngGainMax.Value), 2).ToString & " dBi)"

            Else

                Return "Built In Antenna: " & type.ToString

            End If

        End Function

        Public Function Clone() As interfaceEarthStationAntenna Implements interfaceEarthStationAntenna.Clone

            Return New BuiltIn(type, sngGainMax, sngBeamWidth, sngEfficiency, sngDiameter)

        End Function

        Public Function Test() As String Implements interfaceEarthStationAntenna.Test

            Return ""

        End Function

        Public Function ToCustom() As Custom Implements interfaceEarthStationAntenna.ToCustom

            ' Nothing for the token becomes a default CancellationToken, which is never cancelled,
            ' and a Nothing progress skips reporting. The result is the default 0.01 to 180 degree
            ' curve.
            Return New Custom With {.Data = lstGain(Nothing, Nothing, 0.01, 180, 100)}

        End Function

        ''' <summary>
        ''' Flat pattern: the maximum gain at every angle.
        ''' </summary>
        Private Function ND() As Single?

            Return sngGainMax.Value

        End Function

        Private Function REC_S580_6_CO(ByVal offaxisAngle As Single) As Single?

            ' D/λ from G = η(πD/λ)². Example: 40 dBi and efficiency 0.6 give sqrt(10000 / 5.92) ≈
            ' 41.09.
            Dim DOverLambda As Double = Math.Sqrt((10 ^ (sngGainMax.Value / 10)) / (sngEfficiency.Value * Math.PI ^ 2))
            Dim GM1 As Double
            ' First sidelobe level by size. For 41.09, the first case gives GM1 = 2 +
            ' 15·log10(41.09) ≈ 26.2 dBi.
            Select Case DOverLambda
                Case Is < 50 : GM1 = 2 + 15 * Math.Log10(DOverLambda)
                Case Is >= 100 : GM1 = -1 + 15 * Math.Log10(DOverLambda)
                Case Else : GM1 = -21 + 25 * Math.Log10(DOverLambda)
            End Select
            ' Angle where the main lobe falls to GM1. For the example, 20/41.09 · sqrt(40 − 26.2)
            ' ≈ 1.81 degrees.
            Dim PRecommendedBreakpoint As Double = 20 / DOverLambda * Math.Sqrt(sngGainMax.Value - GM1)

            Dim TransitionRegionOffAxisAngle As Double
            If DOverLambda < 100 Then
                ' For the example, 100/41.09 ≈ 2.43 degrees, so the angles from 1.81 to 2.43 stay
                ' flat at GM1.
                TransitionRegionOffAxisAngle = 100 / DOverLambda
            Else
                TransitionRegionOffAxisAngle = 15.85 * DOverLambda ^ -0.6
            End If

            ' Upper end of the decaying sidelobe region in both branches below; beyond it the gain
            ' is constant up to 180.
            Dim PSecondBreakpointThreshold As Double = 47.863009232263829 ' Single Sided

            Select Case DOverLambda

                Case Is < 50

                    ' Negative angles give Nothing, so lstGain drops them. Beyond 180 no branch
                    ' matches and the function falls through to Return Nothing.
                    If offaxisAngle < 0 Then

                        Return Nothing

                    ElseIf offaxisAngle < PRecommendedBreakpoint Then

                        Dim mainLobeGain As Double?
                        mainLobeGain = sngGainMax
                        ' Parabolic main lobe. For the example at 1 degree: 40 − 0.0025·41.09² ≈
                        ' 35.8 dBi.
                        mainLobeGain -= (0.0025 * (DOverLambda * offaxisAngle) ^ 2)

                        Return CSng(mainLobeGain.Value)

                    ElseIf offaxisAngle < TransitionRegionOffAxisAngle Then

                        Return CSng(GM1)

                    ElseIf offaxisAngle < PSecondBreakpointThreshold Then

                        Return CSng(52 - 10 * Math.Log10(DOverLambda) - 25 * Math.Log10(offaxisAngle))

                    ElseIf offaxisAngle <= 180 Then

                        Return CSng(10 - 10 * Math.Log10(DOverLambda))

                    End If

                ' Large antennas add a 19.95 degree split: 29 − 25·log10(φ) up to it, and 32 −
                ' 25·log10(φ) capped at −3.5 beyond it.
                Case Is >= 50

                    If offaxisAngle < 0 Then

                        Return Nothing

                    ElseIf offaxisAngle < PRecommendedBreakpoint Then

                        Dim mainLobeGain As Double?
                        mainLobeGain = sngGainMax
                        mainLobeGain -= (0.0025 * (DOverLambda * offaxisAngle) ^ 2)

                        Return CSng(mainLobeGain.Value)

                    ElseIf offaxisAngle < TransitionRegionOffAxisAngle Then

                        Return CSng(GM1)

                    ElseIf offaxisAngle <= 19.95 Then

                        Return CSng(29 - 25 * Math.Log10(offaxisAngle))

                    ElseIf offaxisAngle < PSecondBreakpointThreshold Then

                        ' Math.Min keeps this segment at or below −3.5 dBi.
                        Return CSng(Math.Min(-3.5, 32 - 25 * Math.Log10(offaxisAngle)))

                    ElseIf offaxisAngle <= 180 Then

                        Return -10

                    End If

            End Select

            Return Nothing

        End Function

        Private Function REC_S465_5_CO(ByVal offaxisAngle As Single) As Single?

            ' Same D/λ formula as the S.580 pattern.
            Dim DOverLambda As Double = Math.Sqrt((10 ^ (sngGainMax.Value / 10)) / (sngEfficiency.Value * Math.PI ^ 2))
            Dim PMainLobeUpperBoundGain As Double
            Dim PRecommendedBreakpoint As Double
            Dim TransitionRegionOffAxisAngle As Double

            ' Up to 100 the plateau and transition scale with D/λ. For 41.09 the plateau is ≈ 22.3
            ' dBi and the transition is 100/41.09 ≈ 2.43 degrees. Above 100 they are fixed at 32
            ' dBi and 1 degree.
            If DOverLambda <= 100 Then
                PMainLobeUpperBoundGain = -18 + 25 * Math.Log10(DOverLambda)
                TransitionRegionOffAxisAngle = 100 / DOverLambda
            Else
                PMainLobeUpperBoundGain = 32
                TransitionRegionOffAxisAngle = 1
            End If
            ' Example: 20/41.09 · sqrt(40 − 22.3) ≈ 2.05 degrees. Here that is below the 2.43
            ' degree transition, so the plateau region is not empty.
            PRecommendedBreakpoint = 20 / DOverLambda * Math.Sqrt(sngGainMax.Value - PMainLobeUpperBoundGain)
            Dim PSecondBreakpointThreshold As Double = 47.863009232263829 ' Single Sided
            ' As in the S.580 pattern, a negative angle or one above 180 yields Nothing.
            If offaxisAngle < 0 Then

                Return Nothing

            ElseIf offaxisAngle < PRecommendedBreakpoint Then

                Dim mainLobeGain As Double?
                mainLobeGain = sngGainMax
                mainLobeGain -= (0.0025 * (DOverLambda * offaxisAngle) ^ 2)

                Return CSng(mainLobeGain.Value)

            ElseIf offaxisAngle < TransitionRegionOffAxisAngle Then

                Return CSng(PMainLobeUpperBoundGain)

            ElseIf offaxisAngle < PSecondBreakpointThreshold Then

                Return CSng(32 - 25 * Math.Log10(offaxisAngle))

            ElseIf offaxisAngle <= 180 Then

                Return -10

            End If

            Return Nothing

        End Function

        Private Function AP8_DefaultES(ByVal offAxisAngle As Single) As Single?

            ' Derives D/λ from gain alone using a 7.7 dB offset, so efficiency is never read.
            ' Example: 40 dBi gives 10^(32.3/20) ≈ 41.2.
            Dim DOverLambda As Double = 10 ^ ((sngGainMax.Value - 7.7) / 20)
            ' The large-antenna branch uses a transition at 15.85·(D/λ)^−0.6 and a −10 dBi floor.
            ' The small branch uses 100/(D/λ) and a floor of 10 − 10·log10(D/λ).
            If DOverLambda >= 100 Then

                Dim P8847G1 As Double = 2 + 15 * Math.Log10(DOverLambda)
                Dim P8847X As Double = 20 / DOverLambda * (sngGainMax.Value - P8847G1) ^ 0.5
                Dim P8847X1 As Double = 15.85 * DOverLambda ^ -0.6

                If offAxisAngle < P8847X Then

                    Return CSng(sngGainMax.Value - 0.0025 * (DOverLambda * offAxisAngle) ^ 2)

                ElseIf offAxisAngle < P8847X1 Then

                    Return CSng(P8847G1)

                ElseIf offAxisAngle < 48 Then

                    Return CSng(32 - 25 * Math.Log10(offAxisAngle))

                ElseIf offAxisAngle <= 180 Then

                    Return -10

                End If

            Else

                Dim P8847G1 As Double = 2 + 15 * Math.Log10(DOverLambda)
                Dim P8847X As Double = 20 / DOverLambda * (sngGainMax.Value - P8847G1) ^ 0.5
                ' Sidelobe intercept that falls with size. For 41.2 it is 52 − 16.15 ≈ 35.85 dBi.
                Dim P8847G2 As Double = 52 - 10 * Math.Log10(DOverLambda)
                Dim P8847X1 As Double = 100 / DOverLambda

                If offAxisAngle < P8847X Then

                    Return CSng(sngGainMax.Value - 0.0025 * (DOverLambda * offAxisAngle) ^ 2)

                ElseIf offAxisAngle < P8847X1 Then

                    Return CSng(P8847G1)

                ElseIf offAxisAngle < 48 Then

                    Return CSng(P8847G2 - 25 * Math.Log10(offAxisAngle))

                ElseIf offAxisAngle <= 180 Then

                    Return CSng(10 - 10 * Math.Log10(DOverLambda))

                End If

            End If

            ' Reached only when the angle is above 180 or not comparable, for example NaN.
            Return Nothing

        End Function

        ''' <summary>
        ''' Nested EnumConverter pairing each typAntenna member with a fixed display string.
        ''' ConvertTo and ConvertFrom must use the same strings to round-trip.
        ''' </summary>
        Public Class AntennaTypeConverter : Inherits EnumConverter

            Public Sub New()

                MyBase.New(GetType(typAntenna))

            End Sub

            Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

                If destinationType Is GetType(String) AndAlso TypeOf value Is typAntenna Then

                    Select Case DirectCast(value, typAntenna)

                        Case typAntenna.ND

                            Return "ND"

                        Case typAntenna.REC_S465_5

                            Return "ITU-R REC S.465-5"

                        Case typAntenna.REC_S580_6

                            Return "ITU-R REC S.580-6"

                        Case typAntenna.AP8_DEFAULT

                            Return "Appendix 8 (Default)"

                    End Select

                End If

                ' Non-string targets and undefined enum values fall back to EnumConverter
                ' behaviour.
                Return MyBase.ConvertTo(context, culture, value, destinationType)

            End Function

            Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

                If TypeOf value Is String Then

                    Dim s1 As String = CType(value, String)

                    Select Case s1

                        Case "ND"

                            Return typAntenna.ND

                        Case "ITU-R REC S.465-5"

                            Return typAntenna.REC_S465_5

                        Case "ITU-R REC S.580-6"

                            Return typAntenna.REC_S580_6

                        Case "Appendix 8 (Default)"

                            Return typAntenna.AP8_DEFAULT

                    End Select

                End If

                ' Unmatched strings, including member names such as "REC_S465_5", go to
                ' EnumConverter, which parses enum names.
                Return MyBase.ConvertFrom(context, culture, value)

            End Function

        End Class

    End Class

End Namespace
