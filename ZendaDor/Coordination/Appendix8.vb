Imports ZendaDor.Coordination.Data
Imports ZendaDor.Antenna_SpaceStation
Imports ZendaDor.Coordination.Appendix8.ResultOverall_CaseI
Imports System.Threading
Imports ZendaDor.ServiceArea_SpaceStation
Imports ZendaDor.Coordination.CommonDataCache
Imports ZendaDor.Coordination.Appendix8.DataCache

Namespace Coordination

    ''' <summary>
    '''     Contains routines/functions for calculations according to appendix 8 in the RR.
    ''' </summary>
    ''' <remarks>
    '''     This class was created so that computations can be done faster by the Coordination and Calculation algorithm. This
    '''     class also groups routines that are perform on a beam to beam basis.
    ''' </remarks>
    <Serializable()>
    Public Class Appendix8

        ''' <summary>
        ''' Names the two result quantities, DeltaT in kelvin and percent DeltaT/T; the private
        ''' field resType holds one of them and starts at typDeltaToverT.
        ''' </summary>
        Public Enum enumResultType As Byte
            typDeltaToverT
            typDeltaT
        End Enum

        ''' <summary>
        ''' Carries one computed result to event handlers. For the upper-bound events the same
        ''' object is read back after the handlers return, so a handler that sets blnSkip to True
        ''' stops the detailed calculation for that earth station and emission.
        ''' </summary>
        <Serializable()>
        Public Class ResultEventArgs
            Inherits EventArgs
            Public Property Result As ResultOutput
            ''' <summary>
            ''' Starts False, so when no handler is attached or none changes it, the upper-bound
            ''' check never suppresses the detailed calculation.
            ''' </summary>
            Public Property blnSkip As Boolean = False

            Public Sub New(ByVal _result As ResultOutput)
                Result = _result
            End Sub

            Public Sub New(ByVal _result As ResultOutput, ByVal _blnSkip As Boolean)
                Result = _result
                blnSkip = _blnSkip
            End Sub
        End Class

        <Serializable()> Public Class ResultCaseI_Downlink
            Implements ResultOutput

            Public vES As cAssociatedEarthStationData
            ''' <summary>
            ''' The point actually used in the calculation: the station's own location for specific
            ''' stations and test points, a service-area grid point for typical stations, and the
            ''' interfering satellite's longitude at latitude zero for the upper-bound check.
            ''' </summary>
            Public vESLocation As Nullable(Of PointF)
            Public iEmiss As cEmissionData
            Public freq As AssignmentOverlapData
            ''' <summary>
            ''' Copied from the calculator's UsePolarisation setting when the result is built; any
            ''' isolation factor has already been applied inside Result, so this flag only records
            ''' the setting.
            ''' </summary>
            Public blnUsePolarisation As Boolean = False

            Public Result As Result
            ''' <summary>
            ''' Records whether earth-station gains were interpolated or looked up; the constructor
            ''' overwrites the True default with the calculator's setting.
            ''' </summary>
            Public AssumptionUseESInterpolation As Boolean = True

            Public Sub New()
            End Sub

            Public Sub New(ByVal _vES As cAssociatedEarthStationData,
                           ByVal _vESLocation As Nullable(Of PointF),
                           ByVal _iEmiss As cEmissionData,
                           ByVal _freq As AssignmentOverlapData,
                           ByVal _blnUsePolarisation As Boolean,
                           ByVal _result As Result,
                           ByVal _AssumptionUseESInterpolation As Boolean)

                vES = _vES
                vESLocation = _vESLocation
                iEmiss = _iEmiss
                freq = _freq
                blnUsePolarisation = _blnUsePolarisation
                Result = _result
                AssumptionUseESInterpolation = _AssumptionUseESInterpolation
            End Sub

            ''' <summary>
            '''     Creates a deep copy of the current class.
            ''' </summary>
            ''' <returns>Deep copy of the current class</returns>
            ''' <remarks></remarks>
            Public Function Clone() As ResultOutput Implements ResultOutput.Clone
                ' Builds the copy by cloning the earth station, emission, frequency overlap and
                ' Result, then relinks a cloned parent chain for each side so navigation from the
                ' copy goes through cloned group, beam and notice objects.
                Dim ESRes As New ResultCaseI_Downlink
                ESRes.vES = vES.Clone
                ' The earth station sits three levels below its notice (group, beam, notice), so
                ' all three Parent links must be set here or the dereferences throw
                ' NullReferenceException.
                Dim ESGroup As cGroupData = vES.Parent.Clone
                Dim ESBeam As cBeamData = vES.Parent.Parent.Clone
                Dim ESNotice As cNoticeData = vES.Parent.Parent.Parent.Clone
                ' Each level is cloned on its own and then rewired; the assignments set Parent
                ' only on the clones, leaving the source objects' links as they were.
                ESRes.vES.Parent = ESGroup
                ESGroup.Parent = ESBeam
                ESBeam.Parent = ESNotice

                ' The emission also hangs three levels below its notice and gets the same
                ' treatment, giving the copy a separate group, beam and notice for the interfering
                ' side.
                ESRes.iEmiss = iEmiss.Clone
                Dim iEmissGroup As cGroupData = iEmiss.Parent.Clone
                Dim iEmissBeam As cBeamData = iEmiss.Parent.Parent.Clone
                Dim iEmissNotice As cNoticeData = iEmiss.Parent.Parent.Parent.Clone
                ESRes.iEmiss.Parent = iEmissGroup
                iEmissGroup.Parent = iEmissBeam
                iEmissBeam.Parent = iEmissNotice

                ' A Nullable PointF is a value type, so plain assignment copies it.
                ESRes.vESLocation = vESLocation
                ESRes.freq = freq.Clone

                ESRes.blnUsePolarisation = blnUsePolarisation
                ESRes.Result = Result.Clone()
                ESRes.AssumptionUseESInterpolation = AssumptionUseESInterpolation
                Return ESRes
            End Function

            ''' <summary>
            '''     The %DeltaT/T for the emission in the victim receiver.
            ''' </summary>
            ''' <return>%DeltaT/T value as a double in %.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaToverT As Double Implements ResultOutput.DeltaToverT
                Get
                    Return Result.DeltaToverT
                End Get
            End Property

            ''' <summary>
            '''     The DeltaT for the emission in the victim receiver.
            ''' </summary>
            ''' <return>DeltaT value as a double in Kelvin.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaT As Double Implements ResultOutput.DeltaT
                Get
                    Return Result.DeltaT
                End Get
            End Property

            ''' <summary>
            '''     Identifies if the resulting %DeltaT/T is less than a given percent value.
            ''' </summary>
            ''' <param name="dblPercent">Percentage to test. Default = 6%.</param>
            ''' <returns>True if %DeltaT/T is less than or equal to the given percent value.</returns>
            ''' <remarks></remarks>
            Public ReadOnly Property Pass(Optional ByVal dblPercent As Double = 6) As Boolean
                Get
                    ' Calls Result's default property Pass, which compares DeltaToverT with
                    ' dblPercent using less-or-equal; for example 6.0 against the default 6
                    ' passes, 6.01 does not.
                    Return Result(dblPercent)
                End Get
            End Property
        End Class

        <Serializable()> Public Class ResultCaseI_Uplink
            Implements ResultOutput

            Public vGroup As cGroupData
            Public iEmiss As cEmissionData
            Public iES As cAssociatedEarthStationData
            ''' <summary>
            ''' The point used for the interfering station: its own location for specific stations
            ''' and test points, a grid point for typical stations, or the victim satellite's
            ''' longitude at latitude zero for the upper-bound check.
            ''' </summary>
            Public iESLocation As Nullable(Of PointF)
            Public freq As AssignmentOverlapData
            Public blnUsePolarisation As Boolean = False

            Public Result As Result
            Public AssumptionUseESInterpolation As Boolean

            Public Sub New()
            End Sub

            Public Sub New(ByVal _vGroup As cGroupData,
                           ByVal _iEmiss As cEmissionData,
                           ByVal _iES As cAssociatedEarthStationData,
                           ByVal _iESLocation As Nullable(Of PointF),
                           ByVal _freq As AssignmentOverlapData,
                           ByVal _blnUsePolarisation As Boolean,
                           ByVal _result As Result,
                           ByVal _AssumptionUseESInterpolation As Boolean)

                vGroup = _vGroup
                iEmiss = _iEmiss
                iES = _iES
                iESLocation = _iESLocation
                freq = _freq
                blnUsePolarisation = _blnUsePolarisation
                Result = _result
                AssumptionUseESInterpolation = _AssumptionUseESInterpolation
            End Sub

            ''' <summary>
            '''     Creates a deep copy of the current class.
            ''' </summary>
            ''' <returns>Deep copy of the current class</returns>
            ''' <remarks></remarks>
            Public Function Clone() As ResultOutput Implements ResultOutput.Clone
                Dim ESRes As New ResultCaseI_Uplink
                ' The victim group sits two levels below its notice (beam, notice), so only two
                ' parents are cloned on this side, unlike the three-level chain of the interfering
                ' side.
                ESRes.vGroup = vGroup.Clone
                Dim vBeam As cBeamData = vGroup.Parent.Clone
                Dim vNotice As cNoticeData = vGroup.Parent.Parent.Clone
                ESRes.vGroup.Parent = vBeam
                vBeam.Parent = vNotice

                ESRes.iEmiss = iEmiss.Clone
                ESRes.iES = iES.Clone
                ' Both the cloned earth station and the cloned emission are hung on this single
                ' clone of the emission's group, so in the copy they share one parent object.
                Dim iGroup As cGroupData = iEmiss.Parent.Clone
                Dim iBeam As cBeamData = iEmiss.Parent.Parent.Clone
                Dim iNotice As cNoticeData = iEmiss.Parent.Parent.Parent.Clone
                ESRes.iES.Parent = iGroup
                ESRes.iEmiss.Parent = iGroup
                iGroup.Parent = iBeam
                iBeam.Parent = iNotice

                ESRes.iESLocation = iESLocation
                ESRes.freq = freq.Clone
                ESRes.blnUsePolarisation = blnUsePolarisation
                ESRes.Result = Result.Clone()
                ESRes.AssumptionUseESInterpolation = AssumptionUseESInterpolation
                Return ESRes
            End Function

            ''' <summary>
            '''     The %DeltaT/T for the emission in the victim receiver.
            ''' </summary>
            ''' <return>%DeltaT/T value as a double in %.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaToverT As Double Implements ResultOutput.DeltaToverT
                Get
                    Return Result.DeltaToverT
                End Get
            End Property

            ''' <summary>
            '''     The DeltaT for the emission in the victim receiver.
            ''' </summary>
            ''' <return>DeltaT value as a double in Kelvin.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaT As Double Implements ResultOutput.DeltaT
                Get
                    Return Result.DeltaT
                End Get
            End Property

            ''' <summary>
            '''     Identifies if the resulting %DeltaT/T is less than a given percent value.
            ''' </summary>
            ''' <param name="dblPercent">Percentage to test. Default = 6%.</param>
            ''' <returns>True if %DeltaT/T is less than or equal to the given percent value.</returns>
            ''' <remarks></remarks>
            Public ReadOnly Property Pass(Optional ByVal dblPercent As Double = 6) As Boolean
                Get
                    Return Result(dblPercent)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Holds one Case II result, where the interfering satellite's emission reaches the victim
        ''' satellite directly; there is no earth station and no location, only the two groups'
        ''' data, the overlap and the numeric Result.
        ''' </summary>
        <Serializable()>
        Public Class ResultCaseII
            Implements ResultOutput

            ''' <summary>
            '''     Represents the group data of the victim.
            ''' </summary>
            ''' <remarks></remarks>
            Public vGroup As cGroupData

            ''' <summary>
            '''     Represents the interfering emission.
            ''' </summary>
            ''' <remarks></remarks>
            Public iEmiss As cEmissionData

            ''' <summary>
            '''     Represents the overlapping frequency band assigned.
            ''' </summary>
            ''' <remarks></remarks>
            Public freq As AssignmentOverlapData

            ''' <summary>
            '''     Used to determine if the polarisation of the received signals should be used in calculation (true)
            '''     or ignored (false).
            ''' </summary>
            ''' <remarks></remarks>
            Public blnUsePolarisation As Boolean = False

            ''' <summary>
            ''' Built with a topocentric angle of zero and a path length equal to the
            ''' satellite-to-satellite distance for the geocentric separation.
            ''' </summary>
            Public Result As Result

            Public Sub New()
            End Sub

            Public Sub New(ByVal _vGroup As cGroupData,
                           ByVal _iEmiss As cEmissionData,
                           ByVal _freq As AssignmentOverlapData,
                           ByVal _blnUsePolarisation As Boolean,
                           ByVal _result As Result)

                vGroup = _vGroup
                iEmiss = _iEmiss
                freq = _freq
                blnUsePolarisation = _blnUsePolarisation
                Result = _result
            End Sub

            ''' <summary>
            '''     Creates a deep copy of the current class.
            ''' </summary>
            ''' <returns>Deep copy of the current class</returns>
            ''' <remarks></remarks>
            Public Function Clone() As ResultOutput Implements ResultOutput.Clone
                Dim ESRes As New ResultCaseII
                ESRes.vGroup = vGroup.Clone
                Dim vBeam As cBeamData = vGroup.Parent.Clone
                Dim vNotice As cNoticeData = vGroup.Parent.Parent.Clone
                ESRes.vGroup.Parent = vBeam
                vBeam.Parent = vNotice

                ESRes.iEmiss = iEmiss.Clone
                Dim iGroup As cGroupData = iEmiss.Parent.Clone
                Dim iBeam As cBeamData = iEmiss.Parent.Parent.Clone
                Dim iNotice As cNoticeData = iEmiss.Parent.Parent.Parent.Clone
                ESRes.iEmiss.Parent = iGroup
                iGroup.Parent = iBeam
                iBeam.Parent = iNotice

                ESRes.freq = freq.Clone

                ESRes.blnUsePolarisation = blnUsePolarisation
                ESRes.Result = Result.Clone()
                Return ESRes
            End Function

            ''' <summary>
            '''     The %DeltaT/T for the emission in the victim receiver.
            ''' </summary>
            ''' <return>%DeltaT/T value as a double in %.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaToverT As Double Implements ResultOutput.DeltaToverT
                Get
                    Return Result.DeltaToverT
                End Get
            End Property

            ''' <summary>
            '''     The DeltaT for the emission in the victim receiver.
            ''' </summary>
            ''' <return>DeltaT value as a double in Kelvin.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaT As Double Implements ResultOutput.DeltaT
                Get
                    Return Result.DeltaT
                End Get
            End Property

            ''' <summary>
            '''     Identifies if the resulting %DeltaT/T is less than a given percent value.
            ''' </summary>
            ''' <param name="dblPercent">Percentage to test. Default = 6%.</param>
            ''' <returns>True if %DeltaT/T is less than or equal to the given percent value.</returns>
            ''' <remarks></remarks>
            Public ReadOnly Property Pass(Optional ByVal dblPercent As Double = 6) As Boolean
                Get
                    Return Result(dblPercent)
                End Get
            End Property
        End Class

        <Serializable()>
        Public Class ResultOverall_CaseI
            Implements ResultOutput

            ''' <summary>
            ''' Either link result may be Nothing; the missing link then contributes nothing to the
            ''' totals.
            ''' </summary>
            Public objUp As ResultCaseI_Uplink
            Public objDown As ResultCaseI_Downlink
            Public objNGMA As cNGMAData
            ''' <summary>
            ''' Records which side produced this combination: Downlink when the downlink calculation
            ''' raised it together with the cached uplink result, Uplink for the reverse.
            ''' </summary>
            Public dirGenerated As FilingData.BeamData.typEmissionDirection

            ''' <summary>
            ''' The parameter order puts the downlink first, the reverse of the field declarations;
            ''' the uplink calculation therefore passes the cached downlink result as the first
            ''' argument.
            ''' </summary>
            Public Sub New(ByVal _objDown As ResultCaseI_Downlink,
                            ByVal _objUp As ResultCaseI_Uplink,
                            ByVal _objNGMA As cNGMAData,
                            ByVal _dirGenerated As FilingData.BeamData.typEmissionDirection)

                objUp = _objUp
                objDown = _objDown
                objNGMA = _objNGMA
                dirGenerated = _dirGenerated
            End Sub

            ''' <summary>
            '''     The Delta Temperature for any Satellite Link for Non-GSO NGMA.
            ''' </summary>
            ''' <return>Delta Temperature value as a double.</return>
            ''' <remarks></remarks>
            Public Function CalculateDeltaT() As Double
                ' Each present link contributes its Result.DeltaT in kelvin; a missing link is
                ' passed as Nothing so the shared calculation skips that term.
                Dim dtDown As Nullable(Of Double) = Nothing
                If objDown IsNot Nothing Then
                    dtDown = objDown.Result.DeltaT
                End If
                Dim dtUp As Nullable(Of Double) = Nothing
                If objUp IsNot Nothing Then
                    dtUp = objUp.Result.DeltaT
                End If
                Return CalculateDeltaT(dtDown, dtUp, objNGMA)
            End Function

            ''' <summary>
            '''     The Gain for the satellite transmit beam that generated the earth station pair.
            ''' </summary>
            ''' <return>Gain as a double.</return>
            ''' <remarks></remarks>
            Public Function TransmissionGain() As Double
                ' Returns the NGMA gain of whichever branch, low or high, gave the larger
                ' percentage, so it always pairs with the DeltaT and Noise reported by the same
                ' object.
                Dim dtDown As Nullable(Of Double) = Nothing
                If objDown IsNot Nothing Then
                    dtDown = objDown.Result.DeltaT
                End If
                Dim dtUp As Nullable(Of Double) = Nothing
                If objUp IsNot Nothing Then
                    dtUp = objUp.Result.DeltaT
                End If
                Return TransmissionGain(dtDown, dtUp, objNGMA)
            End Function

            ''' <summary>
            '''     The Noise for the entire review.
            ''' </summary>
            ''' <return>Noise value as a double.</return>
            ''' <remarks></remarks>
            Public Function Noise() As Integer
                ' Returns the NGMA noise temperature of the same winning branch, declared as
                ' Integer.
                Dim dtDown As Nullable(Of Double) = Nothing
                If objDown IsNot Nothing Then
                    dtDown = objDown.Result.DeltaT
                End If
                Dim dtUp As Nullable(Of Double) = Nothing
                If objUp IsNot Nothing Then
                    dtUp = objUp.Result.DeltaT
                End If
                Return Noise(dtDown, dtUp, objNGMA)
            End Function


            ''' <summary>
            '''     Creates a deep copy of the current class.
            ''' </summary>
            ''' <returns>Deep copy of the current class</returns>
            ''' <remarks></remarks>
            Public Function Clone() As ResultOutput Implements ResultOutput.Clone
                ' Each link is cloned only when present, then the NGMA entry is cloned; objNGMA
                ' must not be Nothing here because its Clone is called unconditionally.
                Dim objResultDown As ResultCaseI_Downlink = Nothing
                If objDown IsNot Nothing Then
                    objResultDown = CType(objDown.Clone, ResultCaseI_Downlink)
                End If
                Dim objResultUp As ResultCaseI_Uplink = Nothing
                If objUp IsNot Nothing Then
                    objResultUp = CType(objUp.Clone, ResultCaseI_Uplink)
                End If
                Return New ResultOverall_CaseI(objResultDown, objResultUp, objNGMA.Clone, dirGenerated)
            End Function

            ''' <summary>
            ''' The larger of the low- and high-branch percentages, computed from each link's
            ''' DeltaT; Pass compares this value, not either link's own percentage.
            ''' </summary>
            ReadOnly Property DeltaToverT As Double Implements ResultOutput.DeltaToverT
                Get
                    Dim dtDown As Nullable(Of Double) = Nothing
                    If objDown IsNot Nothing Then
                        dtDown = objDown.Result.DeltaT
                    End If
                    Dim dtUp As Nullable(Of Double) = Nothing
                    If objUp IsNot Nothing Then
                        dtUp = objUp.Result.DeltaT
                    End If
                    Return DToverT(dtDown, dtUp, objNGMA)
                End Get
            End Property

            ReadOnly Property DeltaT As Double Implements ResultOutput.DeltaT
                Get
                    Return CalculateDeltaT()
                End Get
            End Property

            ''' <summary>
            ''' Passes when the chosen overall percentage is at most dblPercent, default 6.
            ''' </summary>
            ReadOnly Property Pass(Optional ByVal dblPercent As Double = 6) As Boolean
                Get
                    Return DeltaToverT <= dblPercent
                End Get
            End Property

            ''' <summary>
            '''     The Delta Temperature for any Satellite Link for Non-GSO NGMA.
            ''' </summary>
            ''' <param name="dtDown">%DeltaT/T for the emission in the victim receiver for Downlink arrangement.</param>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>Delta Temperature value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function CalculateDeltaT(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                ' Computes both branch percentages and returns the kelvin total of the larger one.
                ' Example: dtUp 10 K, dtDown 5 K, Gain_Low -10, Gain_High 0, NoiseTemperature_Low
                ' 300, NoiseTemperature_High 1000. Low total is 10 × 0.1 + 5 = 6 K, or 2 percent;
                ' high total is 10 + 5 = 15 K, or 1.5 percent. Low is not below high, so 6 K is
                ' returned.
                Dim low As Double = DeltaToverT_Low(dtDown, dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtDown, dtUp, objNGMA)
                ' Ties go to the low branch because the test is strictly less-than; with both
                ' links missing, both percentages are zero and the low branch is used.
                If (low < high) Then
                    Return DeltaT_High(dtDown, dtUp, objNGMA)
                Else
                    Return DeltaT_Low(dtDown, dtUp, objNGMA)
                End If
            End Function

            ''' <summary>
            '''     The Gain for the satellite transmit beam that generated the earth station pair.
            ''' </summary>
            ''' <param name="dtDown">%DeltaT/T for the emission in the victim receiver for Downlink arrangement.</param>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>Delta Temperature value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function TransmissionGain(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                ' Uses the same branch test as CalculateDeltaT, so in its worked example this
                ' returns Gain_Low, -10; the chosen gain must have a value because .Value is read
                ' without a check.
                Dim low As Double = DeltaToverT_Low(dtDown, dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtDown, dtUp, objNGMA)
                If (low < high) Then
                    Return objNGMA.Gain_High.Value
                Else
                    Return objNGMA.Gain_Low.Value
                End If
            End Function

            ''' <summary>
            '''     The Noise for the entire review.
            ''' </summary>
            ''' <param name="dtDown">%DeltaT/T for the emission in the victim receiver for Downlink arrangement.</param>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>Noise value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function Noise(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Integer
                ' Same branch choice, returning the matching noise temperature, so DeltaT and
                ' Noise from one object always come from one branch.
                Dim low As Double = DeltaToverT_Low(dtDown, dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtDown, dtUp, objNGMA)
                If (low < high) Then
                    Return objNGMA.NoiseTemperature_High.Value
                Else
                    Return objNGMA.NoiseTemperature_Low.Value
                End If
            End Function

            ''' <summary>
            '''     The %DeltaT/T for the entire review.
            ''' </summary>
            ''' <param name="dtDown">%DeltaT/T for the emission in the victim receiver for Downlink arrangement.</param>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>%DeltaT/T value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function DToverT(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                ' Returns the larger branch percentage; both noise temperatures must be set and
                ' non-zero for the percentages to be finite, since each is a divisor.
                Dim low As Double = DeltaToverT_Low(dtDown, dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtDown, dtUp, objNGMA)

                If (low < high) Then
                    Return high
                Else
                    Return low
                End If
            End Function

            ''' <summary>
            ''' Low-branch kelvin total: the uplink term is scaled by 10^(Gain_Low/10), turning the
            ''' dB gain into a linear factor, and the downlink term is added unscaled. Example:
            ''' Gain_Low 3 dB gives a factor of about 2, so dtUp 10 K becomes about 20 K.
            ''' </summary>
            Private Shared Function DeltaT_Low(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                If dtDown IsNot Nothing OrElse dtUp IsNot Nothing Then
                    Dim dblTotal_Low As Double = 0
                    ' When the NGMA carries no low gain, the uplink term enters at factor 1, the
                    ' same as a 0 dB gain.
                    If objNGMA.Gain_Low.HasValue Then
                        If dtUp IsNot Nothing Then
                            dblTotal_Low = (dtUp.Value) * 10 ^ (objNGMA.Gain_Low.Value / 10)
                        End If
                    Else
                        If dtUp IsNot Nothing Then
                            dblTotal_Low = (dtUp.Value)
                        End If
                    End If
                    If dtDown IsNot Nothing Then
                        dblTotal_Low = dblTotal_Low + dtDown.Value
                    End If
                    Return (dblTotal_Low)
                Else
                    ' Neither link present gives zero, so both percentages are zero and callers
                    ' fall into the low branch.
                    Return (0)
                End If
            End Function

            ''' <summary>
            ''' High-branch counterpart of DeltaT_Low, scaling the uplink term by Gain_High instead.
            ''' </summary>
            Private Shared Function DeltaT_High(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                If dtDown IsNot Nothing OrElse dtUp IsNot Nothing Then
                    Dim dblTotal_High As Double = 0
                    If objNGMA.Gain_High.HasValue Then
                        If dtUp IsNot Nothing Then
                            dblTotal_High = (dtUp.Value) * 10 ^ (objNGMA.Gain_High.Value / 10)
                        End If
                    Else
                        If dtUp IsNot Nothing Then
                            dblTotal_High = dtUp.Value
                        End If
                    End If
                    If dtDown IsNot Nothing Then
                        dblTotal_High = (dblTotal_High) + dtDown.Value
                    End If
                    Return (dblTotal_High)

                Else
                    Return (0)
                End If
            End Function

            ''' <summary>
            ''' Percent of the low-branch total over NoiseTemperature_Low; for 6 K over 300 K this
            ''' gives 2.
            ''' </summary>
            Private Shared Function DeltaToverT_Low(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                Return 100.0 * DeltaT_Low(dtDown, dtUp, objNGMA) / objNGMA.NoiseTemperature_Low.Value
            End Function

            ''' <summary>
            ''' Percent of the high-branch total over NoiseTemperature_High; for 15 K over 1000 K
            ''' this gives 1.5.
            ''' </summary>
            Private Shared Function DeltaToverT_High(ByVal dtDown As Nullable(Of Double), ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                Return 100.0 * DeltaT_High(dtDown, dtUp, objNGMA) / objNGMA.NoiseTemperature_High.Value
            End Function

        End Class

        ''' <summary>
        ''' Case II counterpart of ResultOverall_CaseI: the single satellite-to-satellite result is
        ''' scaled by the NGMA low or high gain and compared with the matching noise temperature,
        ''' and the branch with the larger percentage supplies DeltaT, gain and noise.
        ''' </summary>
        <Serializable()>
        Public Class ResultOverall_CaseII
            Implements ResultOutput

            Public obj As ResultCaseII
            Public objNGMA As cNGMAData

            Public Sub New(ByVal _obj As ResultCaseII,
                            ByVal _objNGMA As cNGMAData)

                obj = _obj
                objNGMA = _objNGMA
            End Sub

            ''' <summary>
            '''     The Delta Temperature for any Satellite Link for Non-GSO NGMA.
            ''' </summary>
            ''' <return>Delta Temperature value as a double.</return>
            ''' <remarks></remarks>
            Public Function CalculateDeltaT() As Double
                ' The Case II result's DeltaT is passed as the uplink term, which is the only term
                ' this class scales and sums.
                Dim dtUp As Nullable(Of Double) = Nothing
                If obj IsNot Nothing Then
                    dtUp = obj.Result.DeltaT
                End If
                Return CalculateDeltaT(dtUp, objNGMA)
            End Function

            ''' <summary>
            '''     The Gain for the satellite transmit beam that generated the earth station pair.
            ''' </summary>
            ''' <return>Gain as a double.</return>
            ''' <remarks></remarks>
            Public Function TransmissionGain() As Double
                Dim dtUp As Nullable(Of Double) = Nothing
                If obj IsNot Nothing Then
                    dtUp = obj.Result.DeltaT
                End If
                Return TransmissionGain(dtUp, objNGMA)
            End Function

            ''' <summary>
            '''     The Noise for the entire review.
            ''' </summary>
            ''' <return>Noise value as a double.</return>
            ''' <remarks></remarks>
            Public Function Noise() As Integer
                Dim dtUp As Nullable(Of Double) = Nothing
                If obj IsNot Nothing Then
                    dtUp = obj.Result.DeltaT
                End If
                Return Noise(dtUp, objNGMA)
            End Function

            ''' <summary>
            '''     Creates a deep copy of the current class.
            ''' </summary>
            ''' <returns>Deep copy of the current class</returns>
            ''' <remarks></remarks>
            Public Function Clone() As ResultOutput Implements ResultOutput.Clone
                Dim objResultUp As ResultCaseII = Nothing
                If obj IsNot Nothing Then
                    objResultUp = CType(obj.Clone, ResultCaseII)
                End If
                ' The single result is cloned only when present; the NGMA entry must be set
                ' because its Clone is called unconditionally.
                Return New ResultOverall_CaseII(objResultUp, objNGMA.Clone)
            End Function

            Public ReadOnly Property DeltaToverT As Double Implements ResultOutput.DeltaToverT
                Get
                    Dim dtUp As Nullable(Of Double) = Nothing
                    If obj IsNot Nothing Then
                        dtUp = obj.Result.DeltaT
                    End If
                    Return DToverT(dtUp, objNGMA)
                End Get
            End Property

            Public ReadOnly Property DeltaT As Double Implements ResultOutput.DeltaT
                Get
                    Return CalculateDeltaT()
                End Get
            End Property

            Public ReadOnly Property Pass(Optional ByVal dblPercent As Double = 6) As Boolean
                Get
                    Return DeltaToverT <= dblPercent
                End Get
            End Property

            ''' <summary>
            '''     The Delta Temperature for any Satellite Link for Non-GSO NGMA.
            ''' </summary>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>Delta Temperature value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function CalculateDeltaT(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                ' Example: DeltaT 10 K, Gain_Low -10, Gain_High 0, NoiseTemperature_Low 100,
                ' NoiseTemperature_High 500. Low gives 1 K and 1 percent, high gives 10 K and 2
                ' percent; low is below high, so 10 K is returned, with gain 0 and noise 500 from
                ' the sibling members.
                Dim low As Double = DeltaToverT_Low(dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtUp, objNGMA)
                If (low < high) Then
                    Return DeltaT_High(dtUp, objNGMA)
                Else
                    Return DeltaT_Low(dtUp, objNGMA)
                End If
            End Function

            ''' <summary>
            '''     The Noise for the entire review.
            ''' </summary>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>Noise value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function Noise(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Integer
                Dim low As Double = DeltaToverT_Low(dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtUp, objNGMA)
                If (low < high) Then
                    Return objNGMA.NoiseTemperature_High.Value
                Else
                    Return objNGMA.NoiseTemperature_Low.Value
                End If
            End Function

            ''' <summary>
            '''     The Gain for the satellite transmit beam that generated the earth station pair.
            ''' </summary>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>Delta Temperature value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function TransmissionGain(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                Dim low As Double = DeltaToverT_Low(dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtUp, objNGMA)
                If (low < high) Then
                    Return objNGMA.Gain_High.Value
                Else
                    Return objNGMA.Gain_Low.Value
                End If
            End Function

            ''' <summary>
            '''     The %DeltaT/T for the entire review.
            ''' </summary>
            ''' <param name="dtUp">%DeltaT/T for the generating transmitter in the interfering space station for Uplink arrangement.</param>
            ''' <param name="objNGMA">The NGMA notice that contains Gain and Feeder Loss data.</param>
            ''' <return>%DeltaT/T value as a double.</return>
            ''' <remarks></remarks>
            Public Shared Function DToverT(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                Dim low As Double = DeltaToverT_Low(dtUp, objNGMA)
                Dim high As Double = DeltaToverT_High(dtUp, objNGMA)

                If (low < high) Then
                    Return high
                Else
                    Return low
                End If
            End Function

            ''' <summary>
            ''' With no result the total is zero; otherwise the kelvin value is multiplied by
            ''' 10^(Gain_Low/10), or left as is when no low gain exists.
            ''' </summary>
            Private Shared Function DeltaT_Low(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                If dtUp IsNot Nothing Then
                    Dim dblTotal_Low As Double = 0
                    If objNGMA.Gain_Low.HasValue Then
                        dblTotal_Low = (dtUp.Value) * 10 ^ (objNGMA.Gain_Low.Value / 10)
                    Else
                        dblTotal_Low = dtUp.Value
                    End If
                    Return (dblTotal_Low)
                Else
                    Return (0)
                End If
            End Function

            Private Shared Function DeltaToverT_Low(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                Return 100.0 * DeltaT_Low(dtUp, objNGMA) / objNGMA.NoiseTemperature_Low.Value
            End Function

            ''' <summary>
            ''' High-branch counterpart, scaling by Gain_High; with no result it likewise returns
            ''' zero.
            ''' </summary>
            Private Shared Function DeltaT_High(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                If dtUp IsNot Nothing Then
                    Dim dblTotal_High As Double = 0
                    If objNGMA.Gain_High.HasValue Then
                        dblTotal_High = (dtUp.Value) * 10 ^ (objNGMA.Gain_High.Value / 10)
                    Else
                        dblTotal_High = dtUp.Value
                    End If
                    Return (dblTotal_High)
                Else
                    Return (0)
                End If
            End Function

            Private Shared Function DeltaToverT_High(ByVal dtUp As Nullable(Of Double), ByVal objNGMA As cNGMAData) As Double
                Return 100.0 * DeltaT_High(dtUp, objNGMA) / objNGMA.NoiseTemperature_High.Value
            End Function
        End Class
        ''' <summary>
        '''     Represents the result obtained from the calculation according to Appendix 8.
        ''' </summary>
        ''' <remarks></remarks>
        Public Class ResultData
            ''' <summary>
            ''' Names positions in Result.strData; only position 3 is named.
            ''' </summary>
            Public Enum DegBit
                NoCoordNoAction = 3
            End Enum
        End Class

        ''' <summary>
        ''' Holds the link-budget terms of one interference path and derives DeltaT, DeltaToverT and
        ''' pass/fail from them on every read, so changing a field changes every derived value. PSD,
        ''' gains and loss are dB quantities that are summed; polIsolation is a linear divisor
        ''' applied afterwards.
        ''' </summary>
        <Serializable()> Public Class Result
            ''' <summary>
            ''' Used only through 10·log10(k), which is about -228.6, so subtracting it adds about
            ''' 228.6 to the sum in DeltaT.
            ''' </summary>
            Public Const k As Double = 1.38E-23
            ''' <summary>
            ''' Interfering emission's maximum power spectral density, summed with the gains on the
            ''' same dB scale.
            ''' </summary>
            Public iPSD As Single
            ''' <summary>
            ''' Transmit term: for downlink the interfering beam's peak plus relative pattern value,
            ''' for uplink the earth station's off-axis gain, for Case II the interfering beam's
            ''' AG/GSO gain.
            ''' </summary>
            Public iTransmitGain As Single
            ''' <summary>
            ''' Receive term: for downlink the victim earth station's off-axis gain, for uplink the
            ''' victim beam's peak plus relative pattern value, for Case II the victim beam's AG/GSO
            ''' gain.
            ''' </summary>
            Public vReceiveGain As Single
            ''' <summary>
            ''' Free-space loss from AP8_FreeSpaceLoss, subtracted in DeltaT.
            ''' </summary>
            Public FSL As Single
            ''' <summary>
            ''' Path length the loss was computed over; it is stored for reporting and enters no
            ''' formula in this class.
            ''' </summary>
            Public PathLength As Single
            ''' <summary>
            ''' Victim noise temperature in kelvin, the denominator of DeltaToverT.
            ''' </summary>
            Public Noise As Single
            Public topoAngle As Nullable(Of Single) = Nothing

            ''' <summary>
            ''' Linear isolation factor: 1 leaves DeltaT unchanged, 4 cuts it to a quarter, 1.4
            ''' divides it by 1.4.
            ''' </summary>
            Public polIsolation As Single = 1
            ''' <summary>
            ''' True when the result came from the upper-bound check, where the off-axis angle is
            ''' the geocentric separation itself.
            ''' </summary>
            Public blnUpperbound As Boolean = False
            ''' <summary>
            ''' Flags read through Item by ResultData.DegBit; index 3 is NoCoordNoAction. The calculation
            ''' sets none of them, so they stay False.
            ''' </summary>
            Public strData(3) As Boolean
            Public ReadOnly Property Item(ByVal bit As ResultData.DegBit) As Boolean
                Get
                    Return strData(bit)
                End Get
            End Property

            Public Sub New()
            End Sub

            ''' <summary>
            ''' The topoAngle argument is a plain Single, so results built through this constructor
            ''' always carry a topocentric angle value.
            ''' </summary>
            Public Sub New(ByVal _iPSD As Single,
                    ByVal _iTransmitGain As Single,
                    ByVal _vReceiveGain As Single,
                    ByVal _topoAngle As Single,
                    ByVal _FSL As Single,
                    ByVal _PathLength As Single,
                    ByVal _Noise As Single,
                    ByVal _polIsolation As Single,
                    ByVal _blnUpperBound As Boolean)

                iPSD = _iPSD
                iTransmitGain = _iTransmitGain
                vReceiveGain = _vReceiveGain
                topoAngle = _topoAngle
                FSL = _FSL
                PathLength = _PathLength
                Noise = _Noise
                polIsolation = _polIsolation
                blnUpperbound = _blnUpperBound
            End Sub

            ''' <summary>
            '''     The DeltaT for the emission in the victim receiver.
            ''' </summary>
            ''' <return>DeltaT value as a double in Kelvin.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaT As Double
                Get
                    ' Sums the dB terms, adds about 228.6 for the -10·log10(k) term, subtracts the
                    ' loss, converts to linear and divides by the isolation. Example: iPSD -60,
                    ' transmit 30, receive 30 and FSL 218.6 give -60 + 30 + 30 + 228.6 - 218.6 =
                    ' 10, so 10^(10/10) = 10 K with isolation 1, or 2.5 K with isolation 4.
                    Return 10 ^ ((iPSD + iTransmitGain + vReceiveGain - 10 * Math.Log10(k) - FSL) / 10) / polIsolation
                End Get
            End Property

            Public ReadOnly Property T As Double
                Get
                    ' The victim noise temperature under the name T, the denominator of the DeltaT
                    ' over T ratio.
                    Return Noise
                End Get
            End Property

            ''' <summary>
            '''     The %DeltaT/T for the emission in the victim receiver.
            ''' </summary>
            ''' <return>%DeltaT/T value as a double in %.</return>
            ''' <remarks></remarks>
            Public ReadOnly Property DeltaToverT As Double
                Get
                    ' Example: DeltaT 10 K over Noise 500 K gives 2 percent. Noise is widened to
                    ' Double, so a zero noise gives Infinity or NaN rather than an exception.
                    Return DeltaT / Noise * 100
                End Get
            End Property

            ''' <summary>
            '''     Identifies if the resulting %DeltaT/T is less than a given percent value.
            ''' </summary>
            ''' <param name="dblPercent">Percentage to test. Default = 6%.</param>
            ''' <returns>True if %DeltaT/T is less than or equal to the given percent value.</returns>
            ''' <remarks></remarks>
            Default Public ReadOnly Property Pass(ByVal dblPercent As Double) As Boolean
                Get
                    ' Default property, so result(6) means result.Pass(6); the bound is inclusive,
                    ' so exactly 6 passes at 6.
                    Return DeltaToverT <= dblPercent
                End Get
            End Property

            ''' <summary>
            '''     Creates a deep copy of the current class.
            ''' </summary>
            ''' <returns>Deep copy of the current class</returns>
            ''' <remarks></remarks>
            Public Function Clone() As Result
                ' Copies the nine scalar fields listed; strData is not among them, so the clone
                ' starts with all flags False.
                Return New Result With {
                    .iPSD = Me.iPSD,
                    .iTransmitGain = Me.iTransmitGain,
                    .vReceiveGain = Me.vReceiveGain,
                    .topoAngle = Me.topoAngle,
                    .FSL = Me.FSL,
                    .PathLength = Me.PathLength,
                    .Noise = Me.Noise,
                    .polIsolation = Me.polIsolation,
                    .blnUpperbound = Me.blnUpperbound
                }
            End Function
        End Class

        ''' <summary>
        ''' One victim–interferer frequency pairing built by AP8_AssignmentData: the victim
        ''' assignment, the interfering assignment, their overlap, and the strap and NGMA entry that
        ''' apply, both Nothing when the victim frequency is not strapped.
        ''' </summary>
        <Serializable()>
        Public Class AssignmentData

            Public vFreq As Frequency
            Public iFreq As Frequency
            ''' <summary>
            ''' The intersection of the two assignments, possibly narrowed further by a restriction
            ''' band; its assigned frequency in MHz drives the free-space loss and the strapping
            ''' cache key.
            ''' </summary>
            Public overlap As Frequency
            Public objStrap As cStrapData
            Public objNGMA As cNGMAData

            Public Sub New(ByVal _vFreq As Frequency,
                           ByVal _iFreq As Frequency,
                           ByVal _overlap As Frequency,
                           ByVal _objStrap As cStrapData,
                           ByVal _objNGMA As cNGMAData)

                vFreq = _vFreq
                iFreq = _iFreq
                overlap = _overlap
                objStrap = _objStrap
                objNGMA = _objNGMA
            End Sub

            Public Function Clone() As AssignmentData
                Return New AssignmentData(vFreq.Clone, iFreq.Clone, overlap.Clone, objStrap.Clone, objNGMA.Clone)
            End Function

            ''' <summary>
            ''' Keeps only the three frequencies for the result objects; they are passed as they
            ''' are, without the Clone calls that Clone makes.
            ''' </summary>
            Public Function ToAssignmentOverlapData() As AssignmentOverlapData
                Return New AssignmentOverlapData(vFreq, iFreq, overlap)
            End Function
        End Class

        ''' <summary>
        ''' Frequency part of an assignment, carried inside each result so handlers can see which
        ''' bands overlapped.
        ''' </summary>
        <Serializable()>
        Public Class AssignmentOverlapData

            Public vFreq As Frequency
            Public iFreq As Frequency
            Public overlap As Frequency

            Public Sub New(ByVal _vFreq As Frequency,
                           ByVal _iFreq As Frequency,
                           ByVal _overlap As Frequency)

                vFreq = _vFreq
                iFreq = _iFreq
                overlap = _overlap
            End Sub

            Public Function Clone() As AssignmentOverlapData
                Return New AssignmentOverlapData(vFreq.Clone, iFreq.Clone, overlap.Clone)
            End Function

            ''' <summary>
            ''' Orders overlaps by their assigned frequency in MHz, lowest first.
            ''' </summary>
            <Serializable()>
            Public Class FreqOverlapDataSorterByAssigned
                Implements IComparer(Of AssignmentOverlapData)

                Public Function Compare(x As AssignmentOverlapData, y As AssignmentOverlapData) As Integer Implements IComparer(Of AssignmentOverlapData).Compare
                    Return x.overlap.Assigned(Frequency.enumType.MHz).CompareTo(y.overlap.Assigned(Frequency.enumType.MHz))
                End Function
            End Class
        End Class

        ''' <summary>
        '''     Represents data caching of obtained data (through file operation) and calculations. This is to ensure that data
        '''     loaded from files or calculation
        '''     performed are not done twice
        '''     for the same input parameters.
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> Public Class DataCache

            ''' <summary>
            ''' Service-area grids with pattern gains, one per service area and beam object, built
            ''' once and reused by reference lookup.
            ''' </summary>
            Public lstESGrid As New ESGridList
            ''' <summary>
            ''' Index of the worst grid point found for each earth station and beam; once stored,
            ''' later emissions and frequencies for that pair are evaluated only at that point.
            ''' </summary>
            Public lstWorstESLocation As New WorstESLocationList
            ''' <summary>
            ''' Pattern gain at the fixed location of specific stations and test points, one per
            ''' station and beam object.
            ''' </summary>
            Public lstESPoint As New ESPointList
            ''' <summary>
            ''' Per-station off-axis gain helpers for the lookup and interpolation modes;
            ''' Retrieve_OffAxisGain picks one list according to AssumptionUseESInterpolation.
            ''' </summary>
            Public lstESLookup As New ESLookupGainList
            Public lstESInterpolate As New ESInterpolateGainList
            ''' <summary>
            ''' AG/GSO gain helpers per beam, each with its own longitude-to-gain memo.
            ''' </summary>
            Public lstAGGSOCached As New AGGSOCachedGainList
            Public lstStrapUplink As New StrappedUplinkList
            Public lstStrapDownlink As New StrappedDownlinkList

            Public Sub New()
            End Sub

            <Serializable()>
            Public Class ESGridList
                Inherits List(Of ESGrid)

                Public Sub New()
                End Sub

                ''' <summary>
                ''' Matches by reference identity on both objects, so a different but equal SA or
                ''' beam instance misses and a new grid is built; the search is linear in the list
                ''' size. A cached grid is returned for any request with the same two objects,
                ''' whatever blnWanted that request carries.
                ''' </summary>
                Public Overloads Function Find(ByVal SA As interfaceSpaceStationSA,
                                               ByVal cBeam As cBeamData) As ESGrid

                    For Each item As ESGrid In Me
                        If (item.cBeam Is cBeam AndAlso
                                item.SA Is SA) Then
                            Return item
                        End If
                    Next
                    Return Nothing
                End Function
            End Class

            <Serializable()>
            Public Class ESGrid
                Public cBeam As cBeamData
                Public SA As interfaceSpaceStationSA
                Public grid As New List(Of PointF)
                Public gain As New List(Of Single)

                Public Sub New(ByVal _SA As interfaceSpaceStationSA,
                               ByVal _cBeam As cBeamData,
                               ByVal blnWanted As Boolean,
                               ByVal ct As CancellationToken)

                    cBeam = _cBeam
                    SA = _SA

                    ' Grid points at the resolution set in Options; the cancellation token is
                    ' passed so a long sampling can be stopped.
                    Dim grd As List(Of PointF) = SA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                    Dim lstGain As List(Of Nullable(Of Single))
                    ' Retrieve_ESGrid passes Wanted when the beam is the victim (uplink typical
                    ' stations) and Interferer when it is the interfering beam (downlink typical
                    ' stations).
                    If blnWanted Then
                        lstGain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, grd, typGain.Wanted, Nothing, ct)
                    Else
                        lstGain = _cBeam.Diagrams.antennaCO.lstGain(Nothing, grd, typGain.Interferer, Nothing, ct)
                    End If


                    ' Points where the pattern gives no value are dropped, keeping grid and gain
                    ' aligned; lstGain must hold one entry per grid point. A Nothing grid leaves
                    ' both lists empty.
                    If (grd IsNot Nothing) Then
                        For i As Integer = 0 To grd.Count - 1
                            If lstGain(i).HasValue = True Then
                                grid.Add(grd(i))
                                gain.Add(lstGain(i).Value)
                            End If
                        Next
                    End If

                    'sort by gain:
                    Dim arrGrid() As PointF = grid.ToArray
                    Dim arrGain() As Single = gain.ToArray
                    ' Array.Sort with two arrays sorts the gains ascending and moves each grid
                    ' point together with its gain.
                    Array.Sort(arrGain, arrGrid)
                    grid.Clear()
                    gain.Clear()
                    ' Reading backwards reverses the order, so gains -3, 0, -10 end up as 0, -3,
                    ' -10 with their points following.
                    For i As Integer = arrGrid.Count - 1 To 0 Step -1
                        grid.Add(arrGrid(i))
                        gain.Add(arrGain(i))
                    Next
                End Sub
            End Class

            <Serializable()>
            Public Class WorstESLocationList
                Inherits List(Of WorstESLocation)

                Public Sub New()
                End Sub

                ''' <summary>
                ''' Matches station and beam by reference; Nothing means no worst point has been
                ''' recorded yet, which sends the caller into a full grid scan.
                ''' </summary>
                Public Overloads Function Find(ByVal ES As cAssociatedEarthStationData,
                                               ByVal Beam As cBeamData) As WorstESLocation

                    For Each item As WorstESLocation In Me
                        If (item.ES Is ES AndAlso
                                item.Beam Is Beam) Then
                            Return item
                        End If
                    Next
                    Return Nothing

                End Function
            End Class

            <Serializable()>
            Public Class WorstESLocation
                Public ES As cAssociatedEarthStationData
                Public Beam As cBeamData
                Public pointIndex As Nullable(Of Integer)

                Public Sub New(ByVal _ES As cAssociatedEarthStationData, ByVal _Beam As cBeamData, ByVal _pointIndex As Nullable(Of Integer))
                    ES = _ES
                    Beam = _Beam
                    pointIndex = _pointIndex
                End Sub
            End Class

            <Serializable()>
            Public Class ESPointList
                Inherits List(Of ESPoint)

                Public Sub New()
                End Sub

                Public Overloads Function Find(ByVal ES As cAssociatedEarthStationData,
                                               ByVal Beam As cBeamData) As ESPoint

                    For Each item As ESPoint In Me
                        If (item.ES Is ES AndAlso
                                item.Beam Is Beam) Then
                            Return item
                        End If
                    Next
                    Return Nothing

                End Function
            End Class

            <Serializable()>
            Public Class ESPoint
                Public ES As cAssociatedEarthStationData
                Public Beam As cBeamData
                Public gain As Nullable(Of Single)

                Public Sub New(ByVal _es As cAssociatedEarthStationData,
                               ByVal cBeam As cBeamData,
                               ByVal blnWanted As Boolean)
                    ES = _es
                    Beam = cBeam
                    If blnWanted Then
                        ' The location must have a value because .Value is read; callers test
                        ' Location first. The gain itself may still be Nothing, which callers
                        ' treat as a reason to skip the station.
                        gain = cBeam.Diagrams.antennaCO.Gain(Nothing, _es.Location.Value, typGain.Wanted)
                    Else
                        gain = cBeam.Diagrams.antennaCO.Gain(Nothing, _es.Location.Value, typGain.Interferer)
                    End If
                End Sub
            End Class

            <Serializable()>
            Public Class AGGSOCachedGainList
                Inherits List(Of AGGSOCachedGain)

                Public Sub New()
                End Sub

                ''' <summary>
                ''' Reference match on the beam, giving one gain helper per beam object.
                ''' </summary>
                Public Overloads Function Find(ByVal beam As cBeamData) As AGGSOCachedGain

                    For Each item As AGGSOCachedGain In Me
                        If item.beam Is beam Then
                            Return item
                        End If
                    Next
                    Return Nothing
                End Function
            End Class

            <Serializable()>
            Public Class AGGSOCachedGain
                Public beam As cBeamData
                Public cachedCustom As AGGSO_SpaceStation.Custom
                Public cachedPoints As New Dictionary(Of Single, Single)

                Public Sub New(ByVal _beam As cBeamData)
                    beam = _beam
                End Sub

                Public Function CachedAGGSO(ByVal lng As Single) As Nullable(Of Single)
                    ' A NaN longitude ends the calculation with an exception before any lookup or
                    ' gain evaluation.
                    If (Double.IsNaN(lng)) Then
                        Throw New Exception("Off axis angle is not a valid number")
                    End If

                    Dim retVal As Single
                    If cachedPoints.TryGetValue(lng, retVal) = True Then
                        Return New Nullable(Of Single)(retVal)
                    Else
                        ' When the beam has no diagrams or no aggsoCO, cachedCustom stays Nothing
                        ' and this returns Nothing; retrieveCustom is tried again on each later
                        ' miss.
                        If (cachedCustom Is Nothing) Then retrieveCustom()
                        If cachedCustom Is Nothing Then
                            Return Nothing
                        Else
                            Dim dblGain As Nullable(Of Single) = Nothing
                            dblGain = cachedCustom.GainGSO(lng)
                            ' Stores the computed gain for later calls with the same longitude;
                            ' GainGSO must return a value here because .Value is read.
                            cachedPoints.Add(lng, dblGain.Value)
                            Return dblGain
                        End If
                    End If
                End Function

                ''' <summary>
                ''' Creates the custom gain object at most once; with no diagrams or no aggsoCO it
                ''' leaves cachedCustom as Nothing.
                ''' </summary>
                Private Sub retrieveCustom()
                    If (cachedCustom Is Nothing) Then
                        If (beam.Diagrams Is Nothing) Then
                            cachedCustom = Nothing
                        ElseIf (beam.Diagrams.aggsoCO Is Nothing) Then
                            cachedCustom = Nothing
                        Else
                            cachedCustom = beam.Diagrams.aggsoCO.ToCustom("")
                        End If
                    End If
                End Sub
            End Class

            <Serializable()>
            Public Class StrappedUplinkList
                Inherits List(Of StrappedUplinkData)

                Public Sub New()
                End Sub

                ''' <summary>
                ''' Name uses VB string equality and freq exact Single equality, so a frequency that
                ''' differs by rounding finds no entry.
                ''' </summary>
                Public Overloads Function Find(ByVal name As String, ByVal freq As Single) As StrappedUplinkData

                    For Each item As StrappedUplinkData In Me
                        If (item.Name = name AndAlso
                                item.freq = freq) Then

                            Return item
                        End If
                    Next
                    Return Nothing
                End Function

                ''' <summary>
                ''' Adds a new entry or keeps the worse of the stored and the new result, returning
                ''' the entry either way so callers can treat it as the cache slot for the key.
                ''' </summary>
                Public Function Add(ByVal name As String, ByVal freq As Single, ByVal data As ResultCaseI_Uplink) As StrappedUplinkData

                    Dim item As StrappedUplinkData = Find(name, freq)
                    If (item Is Nothing) Then
                        'Add if not found:
                        item = New StrappedUplinkData(name, freq, data)
                        MyBase.Add(item)
                        Return item
                    Else
                        'Update results if the results obtained gives a worse case:
                        If item.data.Result.DeltaT < data.Result.DeltaT Then
                            ' Example: stored DeltaT 10 K and new 12 K, so the new result replaces
                            ' it; a new 8 K result would leave the stored one in place.
                            item.data = data
                        End If
                        Return item
                    End If
                End Function

            End Class

            ''' <summary>
            ''' One strapping cache entry; data is Nothing when the strapping search produced no
            ''' result, which lets later lookups skip recomputation.
            ''' </summary>
            <Serializable()>
            Public Class StrappedUplinkData
                Public Name As String
                Public freq As Single
                Public data As ResultCaseI_Uplink

                Public Sub New(ByVal _name As String,
                               ByVal _freq As Single,
                               ByVal _data As ResultCaseI_Uplink)

                    Me.Name = _name
                    Me.freq = _freq
                    Me.data = _data
                End Sub
            End Class

            ''' <summary>
            ''' Downlink counterpart of StrappedUplinkList, with the same name-and-frequency key and
            ''' worst-case rule.
            ''' </summary>
            <Serializable()>
            Public Class StrappedDownlinkList
                Inherits List(Of StrappedDownlinkData)

                Public Sub New()
                End Sub

                Public Overloads Function Find(ByVal name As String, ByVal freq As Single) As StrappedDownlinkData

                    For Each item As StrappedDownlinkData In Me
                        If (item.Name = name AndAlso
                                item.freq = freq) Then

                            Return item
                        End If
                    Next
                    Return Nothing
                End Function

                ''' <summary>
                ''' Adds a new entry or replaces its data when the new DeltaT is larger, as in the
                ''' uplink list.
                ''' </summary>
                Public Function Add(ByVal name As String, ByVal freq As Single, ByVal data As ResultCaseI_Downlink) As StrappedDownlinkData

                    Dim item As StrappedDownlinkData = Find(name, freq)
                    If (item Is Nothing) Then
                        'Add if not found:
                        item = New StrappedDownlinkData(name, freq, data)
                        MyBase.Add(item)
                        Return item
                    Else
                        'Update results if the results obtained gives a worse case:
                        If item.data.Result.DeltaT < data.Result.DeltaT Then
                            item.data = data
                        End If
                        Return item
                    End If
                End Function
            End Class

            <Serializable()>
            Public Class StrappedDownlinkData
                Public Name As String
                Public freq As Single
                Public data As ResultCaseI_Downlink

                Public Sub New(ByVal _name As String,
                               ByVal _freq As Single,
                               ByVal _data As ResultCaseI_Downlink)

                    Me.Name = _name
                    Me.freq = _freq
                    Me.data = _data
                End Sub
            End Class
        End Class


        ''' <summary>
        ''' Common view of every result type, so handlers and code holding any result can read
        ''' DeltaT and the percentage and make a copy without knowing which case produced it.
        ''' </summary>
        Public Interface ResultOutput

            ReadOnly Property DeltaToverT As Double
            ReadOnly Property DeltaT As Double
            Function Clone() As ResultOutput
        End Interface

        ''' <summary>
        ''' Error, warning and message events each name the filing object a problem concerns;
        ''' NonSerialized keeps subscribed handlers out of serialized copies.
        ''' </summary>
        <NonSerialized()> Public Event ErrorOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized()> Public Event WarningOccurred As EventHandler(Of InterfaceDataEventArgs)
        <NonSerialized()> Public Event MessageOccurred As EventHandler(Of InterfaceDataEventArgs)

        <NonSerialized()> Public Event PerformedCalculation_CaseI_Downlink As EventHandler(Of ResultEventArgs)
        <NonSerialized()> Public Event PerformedCalculation_CaseI_Uplink As EventHandler(Of ResultEventArgs)
        <NonSerialized()> Public Event PerformedCalculation_CaseII As EventHandler(Of ResultEventArgs)

        <NonSerialized()> Public Event PerformedUpperBoundCheck_CaseI_Downlink As EventHandler(Of ResultEventArgs)
        <NonSerialized()> Public Event PerformedUpperBoundCheck_CaseI_Uplink As EventHandler(Of ResultEventArgs)

        ''' <summary>
        ''' Raised instead of the per-case events when an NGMA entry applies, carrying the combined
        ''' overall result.
        ''' </summary>
        <NonSerialized()> Public Event PerformedCalculation_CaseI_Overall As EventHandler(Of ResultEventArgs)
        <NonSerialized()> Public Event PerformedCalculation_CaseII_Overall As EventHandler(Of ResultEventArgs)

        ''' <summary>
        ''' These switches gate the three paths in the private group-level Run: uplink pairs,
        ''' downlink pairs, and uplink victims against downlink interferers. The public RunDownlink,
        ''' RunUplink and RunBidirectional do not read them.
        ''' </summary>
        Public Property IncludeUplink As Boolean = True
        Public Property IncludeDownlink As Boolean = True
        Public Property IncludeBiDirectional As Boolean = True
        Public Property PerformUpperBoundCheck As Boolean = True
        ''' <summary>
        ''' When a priority or conformity switch is False, the matching filter in the beam-level Run
        ''' and in the strapping search lets every group through.
        ''' </summary>
        Public Property UsePriority As Boolean = True
        Public Property UseVictimConformityWithRR As Boolean = True
        Public Property UseInterfererConformityWithRR As Boolean = True

        ''' <summary>
        ''' When False, Retrieve_PolIsolation returns 1 and polarisation has no effect on any
        ''' result.
        ''' </summary>
        Public Property UsePolarisation As Boolean = False
        ''' <summary>
        ''' Chooses the earth-station gain helper in Retrieve_OffAxisGain: interpolation when True,
        ''' lookup otherwise.
        ''' </summary>
        Public Property AssumptionUseESInterpolation As Boolean = False

        Public Property Tag As Object

        ''' <summary>
        ''' Shared cache for every calculation on this instance; it survives across Run calls until
        ''' ClearCache replaces it, so worst grid points found in one run are reused in the next.
        ''' </summary>
        <NonSerialized()> Private Data As New DataCache
        <NonSerialized()> Private resType As enumResultType = enumResultType.typDeltaToverT
        ''' <summary>
        ''' Set by each public entry point and checked throughout the loops;
        ''' ThrowIfCancellationRequested ends a run with OperationCanceledException.
        ''' </summary>
        <NonSerialized()> Private ct As CancellationToken
        ''' <summary>
        ''' Set only by the notice-level Run; the other entry points leave the last value in place.
        ''' </summary>
        <NonSerialized()> Private objProgress As IProgress(Of ProgressEventArgs)

        <NonSerialized()> Private Const ORB_SEP_LIMIT As Single = 163

        ''' <summary>
        '''     Performs noise budget calculation according to Appendix 8.
        ''' </summary>
        ''' <param name="vNotices">List of victim review notices.</param>
        ''' <param name="iNotices">List of interfering review notices.</param>
        ''' <param name="_objProgress">Used to report progress back to the main thread.</param>
        ''' <param name="_ct">Used to determine (if cancellation pending) if the thread cancellation is requested.</param>
        ''' <returns>True if executed successfully, false otherwise.</returns>
        ''' <remarks></remarks>
        Public Function Run(ByVal vNotices As List(Of cNoticeData),
                            ByVal iNotices As List(Of cNoticeData),
                            ByVal _objProgress As IProgress(Of ProgressEventArgs),
                            ByVal _ct As CancellationToken) As Boolean

            ' Every victim notice is tested against every interfering notice; results arrive only
            ' through the events, and the return value is True whenever the loops finish, while
            ' cancellation leaves the call through an exception instead.
            ct = _ct
            objProgress = _objProgress


            'Report Progress:
            Dim maxRuns As Integer = vNotices.Count * iNotices.Count
            ' Progress is 100·cntRuns/maxRuns; with 2 victim and 3 interfering notices the third
            ' pair reports CInt(33.3) = 33. An empty list makes maxRuns zero, but the loops then
            ' never run, so no division takes place.
            Dim cntRuns As Integer = 0

            For Each vNotice As cNoticeData In vNotices
                For Each iNotice As cNoticeData In iNotices

                    If objProgress IsNot Nothing Then
                        objProgress.Report(New ProgressEventArgs(CInt(100 * cntRuns / maxRuns),
                                                                 "Calculating: " & vNotice.ToString & " vs. " & iNotice.ToString))
                    End If

                    ' Hands the pair its slice of the overall percentage, from 33.3 to 50 in the
                    ' example, so the beam-level reports stay inside that slice.
                    Run(vNotice, iNotice, 100 * cntRuns / maxRuns, 100 * (cntRuns + 1) / maxRuns)

                    ' Checked after each notice pair so a cancelled run stops between pairs as
                    ' well as inside them.
                    ct.ThrowIfCancellationRequested()
                    cntRuns += 1
                Next

            Next

            Return True
        End Function

        ''' <summary>
        ''' Public downlink entry for one group pair with precomputed assignments. It requires
        ''' victim earth stations but, unlike the private group-level path, checks neither
        ''' IncludeDownlink, ORB_SEP_LIMIT nor interfering earth stations, and it resets ct but not
        ''' objProgress.
        ''' </summary>
        Public Function RunDownlink(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal geoAngle As Single, ByVal lstFreq As List(Of AssignmentData), ByVal _ct As CancellationToken) As Boolean
            ct = _ct
            If (vGroup.AssociatedEarthStations.Count > 0 AndAlso lstFreq.Count > 0) Then

                ' Computed once per group pair and applied to every result of the pair.
                Dim polIsolation As Single = Retrieve_PolIsolation(vGroup:=vGroup, iGroup:=iGroup)

                For Each assignment In lstFreq
                    Dim objStrap As cStrapData = assignment.objStrap
                    Dim objNGMA As cNGMAData = assignment.objNGMA

                    ' Returns an empty string when the interfering beam's antenna diagrams can be
                    ' used; any other text is reported as an error and the assignment is skipped.
                    Dim txt As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iGroup.Parent.Diagrams)
                    If txt = "" Then
                        Dim ObjStrapResUplink As DataCache.StrappedUplinkData = Nothing
                        If objStrap IsNot Nothing Then
                            ' For a strapped assignment, the worst uplink result for the strap's
                            ' uplink beam and frequency is looked up or computed so each downlink
                            ' result can be combined with it.
                            ObjStrapResUplink = Retrieve_StrappedUplinkData(objStrap.BeamUp, objStrap.FreqUp, vGroup.Parent.Parent, iGroup.Parent.Parent, geoAngle, polIsolation)
                        End If
                        Dim ObjResUplink As ResultCaseI_Uplink = Nothing
                        If ObjStrapResUplink IsNot Nothing Then
                            ObjResUplink = ObjStrapResUplink.data
                        End If

                        For Each es As cAssociatedEarthStationData In vGroup.AssociatedEarthStations
                            For Each iEmiss As cEmissionData In iGroup.Emissions

                                ' Each victim earth station is evaluated against each interfering
                                ' emission, with caching for strapping off.
                                AP8_CASEI_Downlink(es, iEmiss, geoAngle, assignment.ToAssignmentOverlapData, polIsolation, objNGMA, ObjResUplink, False)
                                ct.ThrowIfCancellationRequested()
                            Next
                        Next
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, txt))
                    End If
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Public uplink entry for one group pair; it requires interfering earth stations and
        ''' otherwise mirrors the private RunUplink, without the IncludeUplink and ORB_SEP_LIMIT
        ''' checks.
        ''' </summary>
        Public Function RunUplink(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal geoAngle As Single, ByVal lstFreq As List(Of AssignmentData), ByVal _ct As CancellationToken) As Boolean
            ct = _ct
            If (iGroup.AssociatedEarthStations.Count > 0 AndAlso lstFreq.Count > 0) Then
                Dim polIsolation As Single = Retrieve_PolIsolation(vGroup:=vGroup, iGroup:=iGroup)

                For Each assignment In lstFreq
                    Dim objStrap As cStrapData = assignment.objStrap
                    Dim objNGMA As cNGMAData = assignment.objNGMA

                    Dim txt As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(vGroup.Parent.Diagrams)
                    If txt = "" Then
                        Dim ObjStrapResDownlink As DataCache.StrappedDownlinkData = Nothing
                        If objStrap IsNot Nothing Then
                            ' For strapped assignments, fetches the worst downlink result for the
                            ' strap's downlink beam and frequency to pair with each uplink result.
                            ObjStrapResDownlink = Retrieve_StrappedDownlinkData(objStrap.BeamDown, objStrap.FreqDown, vGroup.Parent.Parent, iGroup.Parent.Parent, geoAngle, polIsolation)
                        End If
                        Dim ObjResDownlink As ResultCaseI_Downlink = Nothing
                        If ObjStrapResDownlink IsNot Nothing Then
                            ObjResDownlink = ObjStrapResDownlink.data
                        End If

                        For Each iES As cAssociatedEarthStationData In iGroup.AssociatedEarthStations
                            For Each iEmiss As cEmissionData In iGroup.Emissions

                                AP8_CASEI_Uplink(vGroup, iES, iEmiss, geoAngle, assignment.ToAssignmentOverlapData, polIsolation, objNGMA, ObjResDownlink, False)
                                ct.ThrowIfCancellationRequested()
                            Next
                        Next
                    Else

                        OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, txt))
                    End If
                Next
            End If
            Return True
        End Function

        ''' <summary>
        ''' Public Case II entry for one group pair; it mirrors the private RunBidirectional but
        ''' reports missing AG/GSO gains through ErrorOccurred where the private version raises
        ''' WarningOccurred.
        ''' </summary>
        Public Function RunBidirectional(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal geoAngle As Single, ByVal lstFreq As List(Of AssignmentData), ByVal _ct As CancellationToken) As Boolean
            ct = _ct
            If lstFreq.Count > 0 Then
                Dim polIsolation As Single = Retrieve_PolIsolation(vGroup:=vGroup, iGroup:=iGroup)
                'Scenario a): Check iNetGSO(the international notice) to see if it lies in vStation
                'vStation's obscured arcs. If it does, then it is possible that an interfering beam was not modeled
                'in Appendix 8 simulations ahead of a protection scenario tool execution. Therefore, the
                'possibility of an 8-dB interference gain that would result from the lack of a protection system to
                'mitigate such interference needs to be considered in InterfDGM analyses.
                If ITUAPI.GIMS.GSO_Data.InObscuredZone(vGroup.Parent.Parent.OrbitalPosition.Value, iGroup.Parent.Parent.OrbitalPosition.Value) = False Then
                    ' Validation text for the victim beam's AG/GSO diagram; an empty string means
                    ' it can be used.
                    Dim txtVictim As String = CommonRoutines.Diagrams_SpaceStation_TestAGGSOCO(vGroup.Parent, vGroup.Parent.Diagrams)
                    If txtVictim = "" Then
                        ' Victim beam's AG/GSO gain toward the interfering satellite's longitude;
                        ' the interfering beam's gain toward the victim satellite follows, and
                        ' both must exist before any emission is evaluated.
                        Dim vsGain As Nullable(Of Single) = Retrieve_AGGSO(vGroup.Parent, iGroup.Parent.Parent.OrbitalPosition.Value)
                        If vsGain.HasValue Then
                            Dim txtInterferer As String = CommonRoutines.Diagrams_SpaceStation_TestAGGSOCO(iGroup.Parent, iGroup.Parent.Diagrams)
                            If txtInterferer = "" Then
                                Dim isGain As Nullable(Of Single) = Retrieve_AGGSO(iGroup.Parent, vGroup.Parent.Parent.OrbitalPosition.Value)
                                If isGain.HasValue Then
                                    For Each assignment In lstFreq
                                        Dim objStrap As cStrapData = assignment.objStrap
                                        Dim objNGMA As cNGMAData = assignment.objNGMA

                                        ' Only interfering emissions are looped, since Case II has
                                        ' no earth stations on either side.
                                        For Each iEmiss As cEmissionData In iGroup.Emissions
                                            AP8_CASEII(vGroup, iEmiss, geoAngle, assignment.ToAssignmentOverlapData, vsGain, isGain, polIsolation, objNGMA)
                                            ct.ThrowIfCancellationRequested()
                                        Next
                                    Next
                                Else
                                    OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, "No AG/GSO data found for beam, so this case ignored."))
                                End If
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, txtInterferer))
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No AG/GSO data found for beam, so this case ignored."))
                        End If
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, txtVictim))
                    End If
                End If

            End If
            Return True
        End Function


        ''' <summary>
        ''' Replacing the whole cache drops grids, worst points, gain helpers and strapping results;
        ''' cached entries are found by object reference and are not rebuilt when the referenced
        ''' objects change.
        ''' </summary>
        Public Sub ClearCache()
            'Clears any temporary data stored:
            Data = New DataCache
        End Sub

#Region "Run"
        ''' <summary>
        ''' Only pairs where both notices are of Geo type are calculated; other pairs return without
        ''' any event.
        ''' </summary>
        Private Sub Run(ByVal vNotice As cNoticeData,
                        ByVal iNotice As cNoticeData,
                        ByVal dblProgressStart As Double,
                        ByVal dblProgressStop As Double)

            If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo AndAlso
                iNotice.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then

                ' A Nothing angle stops the pair with an error; otherwise the value is used
                ' unchanged for every beam pair.
                Dim geoAngSep As Nullable(Of Single) = vNotice.CalculateGeoCentricAngle(iNotice)
                If geoAngSep.HasValue Then
                    Dim cnt As Integer = 0
                    ' Beam pairs split the notice pair's progress slice evenly.
                    Dim maxCnt As Integer = vNotice.Beams.Count * iNotice.Beams.Count

                    For Each vbeam As cBeamData In vNotice.Beams

                        For Each ibeam As cBeamData In iNotice.Beams

                            Dim dblProgressBeamToBeam As Double = 100 * cnt / maxCnt

                            If objProgress IsNot Nothing Then

                                ' Maps the beam pair's position into the slice: start 20, stop 40,
                                ' 4 beam pairs and cnt 1 give 20 + 0.25 × 20 = 25.
                                objProgress.Report(New ProgressEventArgs(CInt(dblProgressStart + (cnt / maxCnt) * (dblProgressStop - dblProgressStart)), ""))

                            End If

                            Run(vbeam, ibeam, geoAngSep.Value, dblProgressStart + (cnt / maxCnt) * (dblProgressStop - dblProgressStart), dblProgressStart + ((cnt + 1) / maxCnt) * (dblProgressStop - dblProgressStart))

                            ct.ThrowIfCancellationRequested()
                            cnt += 1
                        Next
                    Next

                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vNotice, "Unable to calculate geocentric anglular separation."))
                End If

            End If
        End Sub

        ''' <summary>
        ''' Filters group pairs in the order of the flow diagram and runs each one that passes: the
        ''' beams' overall frequencies must overlap, then the victim group must conform, the
        ''' interfering group must conform, the victim must have priority, and the two groups'
        ''' frequencies must overlap.
        ''' </summary>
        Private Sub Run(ByVal vBeam As cBeamData,
                        ByVal iBeam As cBeamData,
                        ByVal geoAngle As Single,
                        ByVal dblProgressStart As Double,
                        ByVal dblProgressStop As Double)

            'Perform sorting according to the flow diagram in figure 8-2 of ITU-R S.1323-1
            If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) = True Then

                Dim cnt As Integer = 0
                ' Counts every group pair, passing or not, so progress advances evenly whatever
                ' the filters drop.
                Dim maxCnt As Integer = vBeam.Groups.Count * iBeam.Groups.Count

                For Each vGroup As cGroupData In vBeam.Groups
                    'Q1: Conforming system? Yes
                    If CheckConformityWithRRVictim(vGroup) = True Then

                        For Each iGroup As cGroupData In iBeam.Groups
                            'Q2: Conforming system
                            If CheckConformityWithRRInterferer(iGroup) = True Then
                                'Q3: Higher priority? Yes
                                If CheckPriority(vGroup, iGroup) = True Then
                                    'Step 4: Frequencies overlap?
                                    If vGroup.Freq.IsOverlap(iGroup.Freq) = True Then
                                        'Performs the calculation according to the flow diagram in Figure 8-2 of ITU-R S.1323-1

                                        If objProgress IsNot Nothing Then
                                            ' Progress is only reported for pairs that reach the
                                            ' calculation, but cnt still moves for the others.
                                            objProgress.Report(New ProgressEventArgs(CInt(dblProgressStart + (cnt / maxCnt) * (dblProgressStop - dblProgressStart)), ""))
                                        End If

                                        Run(vGroup, iGroup, geoAngle)
                                    End If
                                End If
                            End If
                            ct.ThrowIfCancellationRequested()
                            cnt += 1
                        Next
                    Else
                        ct.ThrowIfCancellationRequested()
                        ' A non-conforming victim group skips all interfering groups at once, so
                        ' the counter jumps by their number to stay in step.
                        cnt = cnt + iBeam.Groups.Count
                    End If
                Next


            End If

        End Sub

        ''' <summary>
        ''' Builds the assignment list for the group pair, computes the polarisation isolation once,
        ''' then picks the case from the two beams' directions.
        ''' </summary>
        Private Sub Run(ByVal vGroup As cGroupData,
                        ByVal iGroup As cGroupData,
                        ByVal geoAngle As Single)

            ' An empty list means no usable frequency pairing, and nothing is calculated for the
            ' pair.
            Dim lstFreq As List(Of AssignmentData) = AP8_AssignmentData(vGroup, iGroup)
            If (lstFreq.Count > 0) Then
                Dim polIsolation As Single = Retrieve_PolIsolation(vGroup:=vGroup, iGroup:=iGroup)

                'Categorize case according to direction:
                Select Case vGroup.Parent.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink

                        Select Case iGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink

                                If (Me.IncludeUplink = True AndAlso
                                    geoAngle < ORB_SEP_LIMIT AndAlso
                                    vGroup.AssociatedEarthStations.Count > 0 AndAlso
                                    iGroup.AssociatedEarthStations.Count > 0) Then
                                    'According to the flow diagram in Figure 8-3a of ITU-R S.1323-1 perform 
                                    RunUplink(vGroup, iGroup, geoAngle, lstFreq, polIsolation)
                                End If

                            Case FilingData.BeamData.typEmissionDirection.Downlink

                                ' Case II runs with no separation limit and no earth-station
                                ' requirement.
                                If Me.IncludeBiDirectional = True Then
                                    'According to the flow diagram in Figure 8-5 of ITU-R S.1323-1 perform 
                                    RunBidirectional(vGroup:=vGroup, iGroup:=iGroup, geoAngle:=geoAngle, lstFreq:=lstFreq, polIsolation:=polIsolation)
                                End If
                        End Select


                    Case FilingData.BeamData.typEmissionDirection.Downlink

                        Select Case iGroup.Parent.Direction
                            ' A downlink victim with an uplink interferer is not calculated.
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                            Case FilingData.BeamData.typEmissionDirection.Downlink

                                If (Me.IncludeDownlink = True AndAlso
                                    geoAngle < ORB_SEP_LIMIT AndAlso
                                    vGroup.AssociatedEarthStations.Count > 0 AndAlso
                                    iGroup.AssociatedEarthStations.Count > 0) Then
                                    'According to the flow diagram in Figure 8-3b of ITU-R S.1323-1 perform 
                                    RunDownlink(vGroup:=vGroup, iGroup:=iGroup, geoAngle:=geoAngle, lstFreq:=lstFreq, polIsolation:=polIsolation)
                                End If
                        End Select

                End Select
            End If
        End Sub

#Region "CaseI - Downlink"

        ''' <summary>
        ''' Per assignment, checks that the interfering beam's antenna diagrams can be used, fetches
        ''' the strapped uplink result when the assignment has a strap, then evaluates each victim
        ''' earth station against each interfering emission.
        ''' </summary>
        Private Sub RunDownlink(ByVal vGroup As cGroupData,
                        ByVal iGroup As cGroupData,
                        ByVal geoAngle As Single,
                        ByVal lstFreq As List(Of AssignmentData),
                        ByVal polIsolation As Single)

            For Each assignment In lstFreq
                Dim objStrap As cStrapData = assignment.objStrap
                Dim objNGMA As cNGMAData = assignment.objNGMA

                Dim txt As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iGroup.Parent.Diagrams)
                If txt = "" Then
                    Dim ObjStrapResUplink As DataCache.StrappedUplinkData = Nothing
                    If objStrap IsNot Nothing Then
                        ' Looked up once per assignment rather than per station, because it
                        ' depends only on the strap's beam and frequency.
                        ObjStrapResUplink = Retrieve_StrappedUplinkData(objStrap.BeamUp, objStrap.FreqUp, vGroup.Parent.Parent, iGroup.Parent.Parent, geoAngle, polIsolation)
                    End If
                    Dim ObjResUplink As ResultCaseI_Uplink = Nothing
                    If ObjStrapResUplink IsNot Nothing Then
                        ObjResUplink = ObjStrapResUplink.data
                    End If

                    For Each es As cAssociatedEarthStationData In vGroup.AssociatedEarthStations
                        For Each iEmiss As cEmissionData In iGroup.Emissions

                            AP8_CASEI_Downlink(es, iEmiss, geoAngle, assignment.ToAssignmentOverlapData, polIsolation, objNGMA, ObjResUplink, False)
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, txt))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Decides whether to calculate a victim earth station and, by station type, where to place
        ''' it. With an NGMA entry, or with the check switched off, it goes straight to the
        ''' calculation; otherwise the upper-bound estimate is raised first and the calculation runs
        ''' unless a handler sets blnSkip.
        ''' </summary>
        Private Sub AP8_CASEI_Downlink(ByVal vES As cAssociatedEarthStationData,
                              ByVal iEmiss As cEmissionData,
                              ByVal geoAngle As Single,
                              ByVal freq As AssignmentOverlapData,
                              ByVal polIsolation As Single,
                              ByVal objNGMA As cNGMAData,
                              ByVal objStrappedUplinkData As ResultCaseI_Uplink,
                              Optional ByVal blnCacheForStrapping As Boolean = False)

            'Continue calculation if NGMA data is available, otherwise perform upper bound test.
            If ((objNGMA IsNot Nothing OrElse PerformUpperBoundCheck = False OrElse AP8_CASEI_Downlink_WorstCase(vES, iEmiss, geoAngle, freq, polIsolation) = False)) Then

                ' Specific stations and test points are calculated once at their own location;
                ' typical stations are searched over the victim service-area grid.
                Select Case vES.Type
                    Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                        If vES.Location IsNot Nothing Then
                            ' Interfering beam's pattern at the station in Interferer mode;
                            ' iEmiss.Parent.Parent is that beam, since an emission sits under a
                            ' group.
                            Dim esPoint As ESPoint = Retrieve_ESPoint(vES, iEmiss.Parent.Parent, False)
                            ' A station where the pattern gives no gain is skipped without a
                            ' message.
                            If esPoint.gain.HasValue Then
                                AP8_CASEI_Downlink(vES,
                                         iEmiss,
                                         geoAngle,
                                         freq,
                                         polIsolation,
                                         esLocation:=vES.Location.Value,
                                         relGain:=esPoint.gain.Value,
                                         objNGMA:=objNGMA,
                                         objStrappedUplinkData:=objStrappedUplinkData,
                                         blnCacheForStrapping:=blnCacheForStrapping)
                            End If
                        Else
                            Select Case vES.Type
                                Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific
                                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "A specific earth station has no location, therefore this case has been ignored."))
                                Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                                    OnErrorOccurred(New InterfaceDataEventArgs(vES, "A test point has no location, therefore this case has been ignored."))
                                Case Else
                            End Select
                        End If

                    Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical
                        ' Grid of the victim group's service area, sampled with the interfering
                        ' beam's pattern and keyed by that service area and beam.
                        Dim esGrid As ESGrid = Retrieve_ESGrid(vES.Parent.Parent, vES.Parent, iEmiss.Parent.Parent, False)
                        ' Looks up a worst point already found for this station and interfering
                        ' beam, possibly for an earlier emission, frequency or run.
                        Dim worstES As WorstESLocation = Data.lstWorstESLocation.Find(vES, iEmiss.Parent.Parent)

                        If worstES Is Nothing Then
                            'Find worst case:
                            If esGrid IsNot Nothing Then
                                ' First encounter: every grid point is calculated, each raising
                                ' its own result event, and the index with the largest percent
                                ' DeltaT/T is remembered.
                                If esGrid.grid.Count > 0 Then
                                    Dim maxDeltaToverT As Nullable(Of Double) = Nothing
                                    Dim maxIndex As Nullable(Of Integer) = Nothing

                                    ' Example: percentages 1.2, 3.5, 3.5 at indices 0 to 2 keep
                                    ' index 1, because the update needs a strictly larger value.
                                    For i As Integer = 0 To esGrid.grid.Count - 1
                                        'Perform calculation:
                                        Dim res As Result = AP8_CASEI_Downlink(vES,
                                                                          iEmiss,
                                                                          geoAngle,
                                                                          freq,
                                                                          polIsolation,
                                                                          esLocation:=esGrid.grid(i),
                                                                          relGain:=esGrid.gain(i),
                                                                          objNGMA:=objNGMA,
                                                                          objStrappedUplinkData:=objStrappedUplinkData,
                                                                          blnIsUpperBound:=False,
                                                                          blnCacheForStrapping:=blnCacheForStrapping)

                                        ' Points where the calculation returned Nothing, such as a
                                        ' missing off-axis gain, are left out of the comparison.
                                        If res IsNot Nothing Then
                                            Dim val As Double = res.DeltaToverT
                                            If maxDeltaToverT Is Nothing OrElse maxDeltaToverT < val Then
                                                'Since either this value is the first value simulated or the current value found is
                                                'greater than the last simulated higher value, update the index of the current gain:
                                                maxIndex = i
                                                maxDeltaToverT = val
                                            End If
                                        End If
                                        ct.ThrowIfCancellationRequested()
                                    Next

                                    ' If every point failed, nothing is stored and the next call
                                    ' scans the grid again.
                                    If maxIndex.HasValue Then
                                        ' From now on, calls for this station and beam use only
                                        ' this point.
                                        Data.lstWorstESLocation.Add(New WorstESLocation(vES, iEmiss.Parent.Parent, maxIndex)) 'add the worse case index.
                                    End If
                                End If
                            End If
                        Else
                            'Use worst case:
                            AP8_CASEI_Downlink(vES,
                                      iEmiss,
                                      geoAngle,
                                      freq,
                                      polIsolation,
                                      esLocation:=esGrid.grid(worstES.pointIndex.Value),
                                      relGain:=esGrid.gain(worstES.pointIndex.Value),
                                      objNGMA:=objNGMA,
                                      objStrappedUplinkData:=objStrappedUplinkData,
                                      blnIsUpperBound:=False,
                                      blnCacheForStrapping:=blnCacheForStrapping)
                        End If

                End Select

            End If
        End Sub

        Private Function AP8_CASEI_Downlink(ByRef vES As cAssociatedEarthStationData,
                              ByVal iEmiss As cEmissionData,
                              ByVal geoAngle As Single,
                              ByVal freq As AssignmentOverlapData,
                              ByVal polIsolation As Single,
                              ByVal esLocation As PointF,
                              ByVal relGain As Single,
                              ByVal objNGMA As cNGMAData,
                              ByVal objStrappedUplinkData As ResultCaseI_Uplink,
                              Optional ByVal blnIsUpperBound As Boolean = False,
                              Optional ByVal blnCacheForStrapping As Boolean = False) As Result
            'Input Data:
            'vES.Parent.Parent.Parent.OrbitalPosition
            'iEmiss.Parent.Parent.Parent.OrbitalPosition
            'PositionEarthStation
            'iEmiss.MaxPSD
            'Gain (Satellite Tx Gain for In-band emission)
            'vES.CoAntenna(PositionSatellite).GainMax 
            'iES.Noise
            'iEmiss.Bandwidth
            'Gain (ES Rx)
            'Off axis gain
            'Polarisation
            If iEmiss.MaxPSD IsNot Nothing Then
                ' A missing antenna or maximum gain falls through to the "No Max Gain" error
                ' below.
                If vES.CoAntenna IsNot Nothing Then
                    Dim objMaxGain As Nullable(Of Single) = vES.CoAntenna.GainMax
                    If objMaxGain IsNot Nothing Then
                        Dim GainMax As Nullable(Of Single) = vES.CoAntenna.GainMax
                        ' Peak gain of the interfering beam, to which the relative pattern value
                        ' is added for the transmit term.
                        Dim MaxGain As Nullable(Of Single) = iEmiss.Parent.Parent.Gain
                        If MaxGain IsNot Nothing Then
                            ' Victim earth station noise temperature, the denominator of the
                            ' percentage.
                            Dim Noise As Nullable(Of Single) = CType(vES.Noise, Nullable(Of Single))
                            'Calculate Topocentric Angle:
                            If Noise IsNot Nothing Then

                                ' d1 is from the victim satellite to the position, d2 from the
                                ' interfering satellite; each needs its notice's OrbitalPosition
                                ' to have a value.
                                Dim d1 As Single = AP8_DistanceEStoSat(vES.Parent.Parent.Parent.OrbitalPosition.Value, esLocation)
                                Dim d2 As Single = AP8_DistanceEStoSat(iEmiss.Parent.Parent.Parent.OrbitalPosition.Value, esLocation)
                                Dim offaxisAngle As Single

                                ' The upper-bound check uses the geocentric separation itself as
                                ' off-axis angle; otherwise the angle between the two satellites
                                ' as seen from the position is used.
                                If (blnIsUpperBound = True) Then
                                    offaxisAngle = geoAngle
                                Else
                                    offaxisAngle = AP8_TopocentricAngle(d1, d2, geoAngle)
                                End If

                                Dim freqMHz As Single = CType(freq.overlap.Assigned(Frequency.enumType.MHz), Single)
                                ' Loss over d2, the interfering path, at the overlap's assigned
                                ' frequency in MHz.
                                Dim FSL As Single = AP8_FreeSpaceLoss(freqMHz, d2)

                                ' Nothing here, after an error or warning has already been raised,
                                ' makes the call return Nothing without a result event.
                                Dim receiveGain As Nullable(Of Single) = Retrieve_OffAxisGain(vES, offaxisAngle)
                                If receiveGain Is Nothing Then Return Nothing

                                ' Example of the terms: MaxPSD -60, beam peak 40 and relative gain
                                ' -3 give a transmit term of 37.
                                Dim coRes As New Result(_iPSD:=iEmiss.MaxPSD.Value,
                                                        _iTransmitGain:=(MaxGain.Value + relGain),
                                                        _vReceiveGain:=receiveGain.Value,
                                                        _topoAngle:=offaxisAngle,
                                                        _FSL:=FSL,
                                                        _PathLength:=d2,
                                                        _Noise:=Noise.Value,
                                                        _polIsolation:=polIsolation,
                                                        _blnUpperBound:=blnIsUpperBound)

                                'Fire event:
                                Dim objRes As New ResultCaseI_Downlink(vES, esLocation, iEmiss, freq, UsePolarisation, coRes, AssumptionUseESInterpolation)

                                'Evaluate overall:
                                If blnCacheForStrapping = True Then
                                    ' During the strapping search the result is stored under the
                                    ' victim beam's name and frequency, keeping the worse one.
                                    Cache_StrappedDownlinkData(vES.Parent.Parent.Name, freqMHz, objRes)
                                End If

                                ' No NGMA: the plain downlink event fires, except for upper-bound
                                ' and strapping-cache calls, whose results are raised elsewhere or
                                ' only stored.
                                If objNGMA Is Nothing Then
                                    'Evaluate between uplink and downlink based DT88 criteria.
                                    If blnIsUpperBound = False AndAlso blnCacheForStrapping = False Then
                                        OnPerformedCalculation_CaseI_Downlink(New ResultEventArgs(objRes))
                                    End If
                                Else
                                    ' With an NGMA, the result is combined with the strapped
                                    ' uplink result, which may be Nothing, and raised as an
                                    ' overall result instead.
                                    OnPerformedCalculation_CaseI_Overall(New ResultEventArgs(New ResultOverall_CaseI(objRes, objStrappedUplinkData, objNGMA, FilingData.BeamData.typEmissionDirection.Downlink)))
                                End If

                                ' Returned so the grid search can compare percentages across
                                ' points.
                                Return coRes
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(vES, "No E/S Noise Temperature value found."))
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(iEmiss.Parent.Parent, "No Satellite gain value found."))
                        End If
                        Return Nothing
                    End If
                End If
                OnErrorOccurred(New InterfaceDataEventArgs(vES, "No Max Gain value found."))
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(iEmiss.Parent, "No Max PSD value found."))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Upper-bound estimate for a victim earth station: the station is placed at the
        ''' interfering satellite's longitude on latitude zero, the interfering beam's peak gain is
        ''' used, and the geocentric separation serves as off-axis angle. It raises the check event
        ''' and returns the handler's blnSkip decision.
        ''' </summary>
        Private Function AP8_CASEI_Downlink_WorstCase(ByVal vES As cAssociatedEarthStationData,
                              ByVal iEmiss As cEmissionData,
                              ByVal geoAngle As Single,
                              ByVal freq As AssignmentOverlapData,
                              ByVal polIsolation As Single) As Boolean

            Dim esLocation As New PointF(iEmiss.Parent.Parent.Parent.OrbitalPosition.Value, 0)
            ' Zero relative gain makes the transmit term the beam's peak gain.
            Dim relGain As Single = 0
            ' NGMA and strapped data are Nothing and the upper-bound flag is set, so this call
            ' raises no calculation event and caches nothing.
            Dim res As Result = Me.AP8_CASEI_Downlink(vES,
                                                      iEmiss,
                                                      geoAngle,
                                                      freq,
                                                      polIsolation,
                                                      esLocation,
                                                      relGain,
                                                      Nothing,
                                                      Nothing,
                                                      True)
            Dim resEvent As New ResultEventArgs(New ResultCaseI_Downlink(vES, esLocation, iEmiss, freq, UsePolarisation, res, AssumptionUseESInterpolation), False)

            ' When the estimate could not be computed, no event fires and False is returned, so
            ' the detailed calculation still runs.
            If (res IsNot Nothing) Then
                OnPerformedUpperBoundCheck_CaseI_Downlink(resEvent)
            End If

            Return resEvent.blnSkip
        End Function

#End Region

#Region "CaseI - Uplink"

        ''' <summary>
        ''' Per assignment, checks the victim beam's antenna diagrams, fetches the strapped downlink
        ''' result for strapped assignments, then evaluates each interfering earth station against
        ''' each interfering emission.
        ''' </summary>
        Private Sub RunUplink(ByVal vGroup As cGroupData,
                        ByVal iGroup As cGroupData,
                        ByVal geoAngle As Single,
                        ByVal lstFreq As List(Of AssignmentData),
                        ByVal polIsolation As Single)

            For Each assignment In lstFreq
                Dim objStrap As cStrapData = assignment.objStrap
                Dim objNGMA As cNGMAData = assignment.objNGMA

                Dim txt As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(vGroup.Parent.Diagrams)
                If txt = "" Then
                    Dim lstResStrap As DataCache.StrappedDownlinkData = Nothing
                    If objStrap IsNot Nothing Then
                        lstResStrap = Retrieve_StrappedDownlinkData(objStrap.BeamDown, objStrap.FreqDown, vGroup.Parent.Parent, iGroup.Parent.Parent, geoAngle, polIsolation)
                    End If
                    Dim resDownlink As ResultCaseI_Downlink = Nothing
                    If lstResStrap IsNot Nothing Then
                        resDownlink = lstResStrap.data
                    End If

                    For Each iES As cAssociatedEarthStationData In iGroup.AssociatedEarthStations
                        For Each iEmiss As cEmissionData In iGroup.Emissions

                            AP8_CASEI_Uplink(vGroup, iES, iEmiss, geoAngle, assignment.ToAssignmentOverlapData, polIsolation, objNGMA, resDownlink, False)
                            ct.ThrowIfCancellationRequested()
                        Next
                    Next

                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, txt))
                End If
            Next

        End Sub

        ''' <summary>
        ''' Uplink counterpart of the downlink decision routine: gates on NGMA,
        ''' PerformUpperBoundCheck and the upper-bound event, then places the interfering earth
        ''' station at its own location or searches its service-area grid.
        ''' </summary>
        Private Sub AP8_CASEI_Uplink(ByVal vGroup As cGroupData, ByVal iES As cAssociatedEarthStationData,
                              ByVal iEmiss As cEmissionData,
                              ByVal geoAngle As Single,
                              ByVal freq As AssignmentOverlapData,
                              ByVal polIsolation As Single,
                              ByVal objNGMA As cNGMAData,
                              ByVal objStrappedDownlinkData As ResultCaseI_Downlink,
                              Optional ByVal blnCacheForStrapping As Boolean = False)


            'Continue calculation if NGMA data is available, otherwise perform upper bound test.
            'NGMA data as a secondary means of comparison between hmax and DT/T.
            'If the upper bound is greater than the interference criteria then perform the calculation.
            If ((objNGMA IsNot Nothing OrElse PerformUpperBoundCheck = False OrElse AP8_CASEI_Uplink_WorstCase(vGroup, iES, iEmiss, geoAngle, freq, polIsolation) = False)) Then

                Select Case iES.Type

                    Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Specific, FilingData.AssociatedEarthStationData.typAssociatedEarthStation.TestPoint
                        If iES.Location IsNot Nothing Then

                            ' Wanted gain of the victim beam at the interfering earth station's location,
                            ' as for the typical grid below. Stations without a gain there are skipped
                            ' without a message.
                            Dim esPoint As ESPoint = Retrieve_ESPoint(iES, vGroup.Parent, True)
                            If esPoint.gain.HasValue Then
                                AP8_CASEI_Uplink(vGroup,
                                         iES,
                                         iEmiss,
                                         geoAngle,
                                         freq,
                                         polIsolation,
                                         esLocation:=iES.Location.Value,
                                         relGain:=esPoint.gain.Value,
                                         objNGMA:=objNGMA,
                                         objStrappedDownlinkData:=objStrappedDownlinkData,
                                         blnCacheForStrapping:=blnCacheForStrapping)
                            End If

                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(iES, "A specific earth station has no location, therefore this case has been ignored."))
                        End If

                    Case FilingData.AssociatedEarthStationData.typAssociatedEarthStation.Typical
                        ' Typical stations need the victim group's service area number to be found
                        ' in the victim beam's diagrams; otherwise the group is reported and
                        ' skipped.
                        If vGroup.SANumber IsNot Nothing AndAlso vGroup.Parent.Diagrams IsNot Nothing AndAlso vGroup.Parent.Diagrams.FindSA(vGroup.SANumber.Value, True) IsNot Nothing Then
                            ' Grid of the interfering station's service area, sampled with the
                            ' victim beam's pattern in Wanted mode, since here the relative gain
                            ' enters the receive term.
                            Dim esGrid As ESGrid = Retrieve_ESGrid(iES.Parent.Parent, iES.Parent, vGroup.Parent, True)
                            ' The worst point is keyed by the interfering station and the victim
                            ' beam.
                            Dim worstES As WorstESLocation = Data.lstWorstESLocation.Find(iES, vGroup.Parent)

                            If worstES Is Nothing Then
                                'Find worst case:
                                If esGrid IsNot Nothing Then
                                    If esGrid.grid.Count > 0 Then
                                        Dim maxDeltaToverT As Nullable(Of Double) = Nothing
                                        Dim maxIndex As Nullable(Of Integer) = Nothing

                                        ' Scan as in the downlink path: each point raises its own
                                        ' result event, and the first strictly largest percentage
                                        ' wins.
                                        For i As Integer = 0 To esGrid.grid.Count - 1
                                            Dim res As Result = Me.AP8_CASEI_Uplink(vGroup,
                                                                    iES,
                                                                    iEmiss,
                                                                    geoAngle,
                                                                    freq,
                                                                    polIsolation,
                                                                    esLocation:=esGrid.grid(i),
                                                                    relGain:=esGrid.gain(i),
                                                                    objNGMA:=objNGMA,
                                                                    objStrappedDownlinkData:=objStrappedDownlinkData,
                                                                    blnIsUpperBound:=False,
                                                                    blnCacheForStrapping:=blnCacheForStrapping)

                                            If res IsNot Nothing Then
                                                Dim val As Double = res.DeltaToverT
                                                If maxDeltaToverT Is Nothing OrElse maxDeltaToverT < val Then
                                                    'Since either this value is the first value simulated or the current value found is
                                                    'greater than the last simulated higher value, update the index of the current gain:
                                                    maxIndex = i
                                                    maxDeltaToverT = val
                                                End If
                                            End If
                                            ct.ThrowIfCancellationRequested()
                                        Next

                                        If maxIndex IsNot Nothing Then
                                            ' The stored index is reused for every later emission
                                            ' and frequency of this station and beam.
                                            Data.lstWorstESLocation.Add(New WorstESLocation(iES, vGroup.Parent, maxIndex))
                                        End If
                                    End If
                                End If
                            Else
                                'Use worst case
                                AP8_CASEI_Uplink(vGroup,
                                         iES,
                                         iEmiss,
                                         geoAngle,
                                         freq,
                                         polIsolation,
                                         esLocation:=esGrid.grid(worstES.pointIndex.Value),
                                         relGain:=esGrid.gain(worstES.pointIndex.Value),
                                         objNGMA:=objNGMA,
                                         objStrappedDownlinkData:=objStrappedDownlinkData,
                                         blnIsUpperBound:=False,
                                         blnCacheForStrapping:=blnCacheForStrapping)
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "No Service Area found associated with this group."))
                        End If

                End Select
            End If
        End Sub

        Private Function AP8_CASEI_Uplink(ByVal vGroup As cGroupData, ByVal iES As cAssociatedEarthStationData,
                              ByVal iEmiss As cEmissionData,
                              ByVal geoAngle As Single,
                              ByVal freq As AssignmentOverlapData,
                              ByVal polIsolation As Single,
                              ByVal esLocation As PointF,
                              ByVal relGain As Single,
                              ByVal objNGMA As cNGMAData,
                              ByVal objStrappedDownlinkData As ResultCaseI_Downlink,
                              Optional ByVal blnIsUpperBound As Boolean = False,
                              Optional ByVal blnCacheForStrapping As Boolean = False) As Result

            'Input Data:
            'vGroup.Parent.Parent.OrbitalPosition
            'iEmiss.Parent.Parent.Parent.OrbitalPosition
            'PositionEarthStation
            'iEmiss.MaxPSD
            'Gain (Satellite Rx Gain for In-band emission)
            'iES.CoAntenna(PositionEarthStation).GainMax
            'vGroup.Noise
            'iEmiss.Bandwidth
            'Gain (ES Tx)
            'Off axis gain
            'Polarisation

            If iEmiss.MaxPSD IsNot Nothing Then
                If iES.CoAntenna IsNot Nothing Then
                    Dim objMaxGain As Nullable(Of Single) = iES.CoAntenna.GainMax
                    If objMaxGain IsNot Nothing Then
                        objMaxGain = iES.CoAntenna.GainMax
                        Dim GainMax As Nullable(Of Single) = objMaxGain.Value
                        ' Peak gain of the victim beam, to which the relative pattern value is
                        ' added for the receive term.
                        Dim MaxGain As Nullable(Of Single) = vGroup.Parent.Gain
                        If MaxGain IsNot Nothing Then
                            ' Victim group noise temperature, the denominator of the percentage.
                            Dim Noise As Nullable(Of Single) = CType(vGroup.Noise, Nullable(Of Single))
                            If Noise IsNot Nothing Then
                                ' d1 reaches the victim satellite, d2 the interfering station's
                                ' own satellite; the topocentric angle separates the two
                                ' directions as seen from the station.
                                Dim d1 As Single = AP8_DistanceEStoSat(vGroup.Parent.Parent.OrbitalPosition.Value, esLocation)
                                Dim d2 As Single = AP8_DistanceEStoSat(iEmiss.Parent.Parent.Parent.OrbitalPosition.Value, esLocation)
                                Dim offaxisAngle As Single

                                If (blnIsUpperBound = True) Then
                                    offaxisAngle = geoAngle
                                Else
                                    offaxisAngle = AP8_TopocentricAngle(d1, d2, geoAngle)
                                End If

                                Dim freqMHz As Single = CType(freq.overlap.Assigned(Frequency.enumType.MHz), Single)
                                ' Unlike the downlink, the loss uses d1, because the interfering
                                ' path ends at the victim satellite.
                                Dim FSL As Single = AP8_FreeSpaceLoss(freqMHz, d1)

                                Dim transmitGain As Nullable(Of Single) = Retrieve_OffAxisGain(iES, offaxisAngle)
                                If transmitGain Is Nothing Then Return Nothing
                                ' The earth station's off-axis gain toward the victim satellite is
                                ' the transmit term. The victim beam's peak gain plus the relative
                                ' pattern value is the receive term.
                                Dim coRes As New Result(_iPSD:=iEmiss.MaxPSD.Value,
                                                        _iTransmitGain:=transmitGain.Value,
                                                        _vReceiveGain:=(MaxGain.Value + relGain),
                                                        _topoAngle:=offaxisAngle,
                                                        _FSL:=FSL,
                                                        _PathLength:=d1,
                                                        _Noise:=Noise.Value,
                                                        _polIsolation:=polIsolation,
                                                        _blnUpperBound:=blnIsUpperBound)

                                'Fire event:
                                Dim objRes As New ResultCaseI_Uplink(vGroup, iEmiss, iES, esLocation, freq, UsePolarisation, coRes, AssumptionUseESInterpolation)

                                'Evaluate overall:
                                If blnCacheForStrapping = True Then
                                    ' Cached under the victim beam's name and frequency during the
                                    ' strapping search.
                                    Cache_StrappedUplinkData(vGroup.Parent.Name, freqMHz, objRes)
                                End If

                                If objNGMA Is Nothing Then
                                    'Evaluate between uplink and downlink based DT88 criteria.
                                    If blnIsUpperBound = False AndAlso blnCacheForStrapping = False Then
                                        OnPerformedCalculation_CaseI_Uplink(New ResultEventArgs(objRes))
                                    End If
                                Else
                                    ' With an NGMA the result is combined with the strapped
                                    ' downlink result, passed first to match the constructor
                                    ' order.
                                    OnPerformedCalculation_CaseI_Overall(New ResultEventArgs(New ResultOverall_CaseI(objStrappedDownlinkData, objRes, objNGMA, FilingData.BeamData.typEmissionDirection.Uplink)))
                                End If
                                Return coRes
                            Else
                                OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "No Group Noise Temperature value found."))
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(iEmiss.Parent.Parent, "No Satellite gain value found."))
                        End If
                        Return Nothing
                    End If
                End If
                OnErrorOccurred(New InterfaceDataEventArgs(iES, "No Max Gain value found."))
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(iEmiss.Parent, "No Max PSD value found."))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Upper-bound estimate for an interfering earth station, placed at the victim satellite's
        ''' longitude on latitude zero with zero relative gain and the geocentric separation as
        ''' off-axis angle; returns the handler's blnSkip decision.
        ''' </summary>
        Private Function AP8_CASEI_Uplink_WorstCase(ByVal vGroup As cGroupData,
                              ByVal iES As cAssociatedEarthStationData,
                              ByVal iEmiss As cEmissionData,
                              ByVal geoAngle As Single,
                              ByVal freq As AssignmentOverlapData,
                              ByVal polIsolation As Single) As Boolean

            ' Example: a victim at 10 degrees gives the point (10, 0), for which
            ' AP8_DistanceEStoSat yields about 35795 km for d1.
            Dim esLocation As New PointF(vGroup.Parent.Parent.OrbitalPosition.Value, 0)
            Dim relGain As Single = 0
            Dim res As Result = Me.AP8_CASEI_Uplink(vGroup,
                                                    iES,
                                                    iEmiss,
                                                    geoAngle,
                                                    freq,
                                                    polIsolation,
                                                    esLocation,
                                                    relGain,
                                                    Nothing,
                                                    Nothing,
                                                    True)
            Dim resEvent As New ResultEventArgs(New ResultCaseI_Uplink(vGroup, iEmiss, iES, esLocation, freq, UsePolarisation, res, AssumptionUseESInterpolation), False)

            If (res IsNot Nothing) Then
                OnPerformedUpperBoundCheck_CaseI_Uplink(resEvent)
            End If

            Return resEvent.blnSkip
        End Function

#End Region

        ''' <summary>
        ''' Case II preparation: unless the interfering satellite lies in the victim's obscured
        ''' zone, both beams' AG/GSO gains toward each other are looked up once and every assignment
        ''' and interfering emission is calculated with them.
        ''' </summary>
        Private Sub RunBidirectional(ByVal vGroup As cGroupData,
                        ByVal iGroup As cGroupData,
                        ByVal geoAngle As Single,
                        ByVal lstFreq As List(Of AssignmentData),
                        ByVal polIsolation As Single)

            'Scenario a): Check iNetGSO(the international notice) to see if it lies in vStation
            'vStation's obscured arcs. If it does, then it is possible that an interfering beam was not modeled
            'in Appendix 8 simulations ahead of a protection scenario tool execution. Therefore, the
            'possibility of an 8-dB interference gain that would result from the lack of a protection system to
            'mitigate such interference needs to be considered in InterfDGM analyses.
            If ITUAPI.GIMS.GSO_Data.InObscuredZone(vGroup.Parent.Parent.OrbitalPosition.Value, iGroup.Parent.Parent.OrbitalPosition.Value) = False Then
                ' Each failure raises one error or warning and ends the pair before the loops, so
                ' no partial set of Case II results is produced.
                Dim txt As String = CommonRoutines.Diagrams_SpaceStation_TestAGGSOCO(vGroup.Parent, vGroup.Parent.Diagrams)
                If txt = "" Then
                    ' Gain of the victim beam toward the interfering satellite's orbital
                    ' longitude, memoised per beam and longitude.
                    Dim vsGain As Nullable(Of Single) = Retrieve_AGGSO(vGroup.Parent, iGroup.Parent.Parent.OrbitalPosition.Value)
                    If vsGain.HasValue Then
                        txt = CommonRoutines.Diagrams_SpaceStation_TestAGGSOCO(iGroup.Parent, iGroup.Parent.Diagrams)
                        If txt = "" Then
                            ' Gain of the interfering beam toward the victim satellite's orbital
                            ' longitude.
                            Dim isGain As Nullable(Of Single) = Retrieve_AGGSO(iGroup.Parent, vGroup.Parent.Parent.OrbitalPosition.Value)
                            If isGain.HasValue Then
                                For Each assignment In lstFreq
                                    Dim objStrap As cStrapData = assignment.objStrap
                                    Dim objNGMA As cNGMAData = assignment.objNGMA

                                    For Each iEmiss As cEmissionData In iGroup.Emissions

                                        AP8_CASEII(vGroup, iEmiss, geoAngle, assignment.ToAssignmentOverlapData,
                                                   vsGain, isGain, polIsolation, objNGMA)
                                        ct.ThrowIfCancellationRequested()
                                    Next
                                Next
                            Else
                                OnWarningOccurred(New InterfaceDataEventArgs(iGroup.Parent, "No AG/GSO data found for beam, so this case ignored."))
                                Exit Sub
                            End If
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, txt))
                            Exit Sub
                        End If
                    Else
                        OnWarningOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No AG/GSO data found for beam, so this case ignored."))
                        Exit Sub
                    End If
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, txt))
                    Exit Sub
                End If
            End If
        End Sub

        ''' <summary>
        ''' Computes one Case II result, the interfering satellite's emission received directly by
        ''' the victim satellite. The path is the straight line between the two satellites, the
        ''' gains are the two beams' AG/GSO gains, and the result is raised as a plain or overall
        ''' event depending on the NGMA entry.
        ''' </summary>
        Private Function AP8_CASEII(ByVal vGroup As cGroupData,
                              ByVal iEmiss As cEmissionData,
                              ByVal geoAngle As Single,
                              ByVal freq As AssignmentOverlapData,
                              ByVal vsGainOffAxis As Nullable(Of Single),
                              ByVal isGainOffAxis As Nullable(Of Single),
                              ByVal polIsolation As Single,
                              ByVal objNGMA As cNGMAData) As Result
            'Input Data:
            'vGroup.Noise
            'iEmiss.MaxPSD
            'Beamwidth vs direction iEmiss.Parent.Parent.To 
            'vGroup.Parent.Parent.OrbitalPosition
            'iEmiss.Parent.Parent.OrbitalPosition
            'GainOffaxis = vGroup.Parent.CoGain
            'Gain of Beam from Interferer Iemiss.Parent.Parent.CoGain 
            'Polarisation = PolaristionMatrix(vGroup,iEmiss)
            'iEmiss.Bandwidth

            If iEmiss.MaxPSD IsNot Nothing Then
                Dim noise As Nullable(Of Single) = CType(vGroup.Noise, Nullable(Of Single))
                If noise IsNot Nothing Then
                    If vsGainOffAxis IsNot Nothing Then
                        If isGainOffAxis IsNot Nothing Then
                            ' Satellite-to-satellite distance from the separation alone; 60
                            ' degrees gives 84332 × sin 30° = 42166 km.
                            Dim isSatDist As Single = AP8_DistanceSattoSat(geoAngle)
                            ' Example: 12000 MHz over 42166 km gives 20 × (4.0792 + 4.6250) +
                            ' 32.45 ≈ 206.5 dB.
                            Dim FSL As Single = AP8_FreeSpaceLoss(CType(freq.overlap.Assigned(Frequency.enumType.MHz), Single), isSatDist)

                            'Do calculation:
                            Dim satRes As New Result(_iPSD:=iEmiss.MaxPSD.Value,
                                                     _iTransmitGain:=isGainOffAxis.Value,
                                                     _vReceiveGain:=vsGainOffAxis.Value,
                                                     _topoAngle:=0,
                                                     _FSL:=FSL,
                                                     _PathLength:=isSatDist,
                                                     _Noise:=noise.Value,
                                                     _polIsolation:=polIsolation,
                                                     _blnUpperBound:=False)

                            Dim objres As New ResultCaseII(vGroup, iEmiss, freq, UsePolarisation, satRes)
                            ' Without an NGMA the plain Case II event fires; with one, an overall
                            ' result scales the DeltaT by the NGMA gain.
                            If objNGMA Is Nothing Then
                                OnPerformedCalculation_CaseII(New ResultEventArgs(objres))
                            Else
                                OnPerformedCalculation_CaseII_Overall(New ResultEventArgs(New ResultOverall_CaseII(objres, objNGMA)))
                            End If

                            Return satRes
                        Else
                            OnErrorOccurred(New InterfaceDataEventArgs(iEmiss.Parent.Parent, "No interfering gain in the direction of the GSO found."))
                        End If

                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No wanted gain in the direction of the GSO found."))
                    End If
                Else
                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "No Group Noise Temperature value found."))
                End If
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(iEmiss, "No Max PSD value found."))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Each On method raises its event with this instance as sender; being Overridable, a
        ''' derived class can intercept a report before or instead of raising it.
        ''' </summary>
        Protected Overridable Sub OnErrorOccurred(ByVal e As InterfaceDataEventArgs)
            RaiseEvent ErrorOccurred(Me, e)
        End Sub

        Protected Overridable Sub OnWarningOccurred(ByVal e As InterfaceDataEventArgs)
            RaiseEvent WarningOccurred(Me, e)
        End Sub

        Protected Overridable Sub OnMessageOccurred(ByVal e As InterfaceDataEventArgs)
            RaiseEvent MessageOccurred(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedCalculation_CaseI_Downlink(ByVal e As ResultEventArgs)
            RaiseEvent PerformedCalculation_CaseI_Downlink(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedCalculation_CaseI_Uplink(ByVal e As ResultEventArgs)
            RaiseEvent PerformedCalculation_CaseI_Uplink(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedCalculation_CaseII(ByVal e As ResultEventArgs)
            RaiseEvent PerformedCalculation_CaseII(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedUpperBoundCheck_CaseI_Downlink(ByVal e As ResultEventArgs)
            RaiseEvent PerformedUpperBoundCheck_CaseI_Downlink(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedUpperBoundCheck_CaseI_Uplink(ByVal e As ResultEventArgs)
            RaiseEvent PerformedUpperBoundCheck_CaseI_Uplink(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedCalculation_CaseI_Overall(ByVal e As ResultEventArgs)
            RaiseEvent PerformedCalculation_CaseI_Overall(Me, e)
        End Sub

        Protected Overridable Sub OnPerformedCalculation_CaseII_Overall(ByVal e As ResultEventArgs)
            RaiseEvent PerformedCalculation_CaseII_Overall(Me, e)
        End Sub
#End Region

#Region "Conformity to RR checks"

        ''' <summary>
        ''' Passes every group when the victim conformity switch is off; otherwise CommonRoutines
        ''' decides.
        ''' </summary>
        Private Function CheckConformityWithRRVictim(ByVal group As cGroupData) As Boolean
            If (UseVictimConformityWithRR = False) OrElse (CommonRoutines.ConformsWithRR(group) = True) Then
                Return True
            Else
                Return False
            End If
        End Function

        Private Function CheckConformityWithRRInterferer(ByVal group As cGroupData) As Boolean
            If (UseInterfererConformityWithRR = False) OrElse (CommonRoutines.ConformsWithRR(group) = True) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Passes when priority is ignored or when the victim group has priority over the
        ''' interfering group.
        ''' </summary>
        Private Function CheckPriority(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData) As Boolean
            If (UsePriority = False) OrElse (CommonRoutines.HasPriority(vGroup, iGroup) = True) Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#Region "Retrieval of data"
        ''' <summary>
        ''' Finds or creates the gain helper for the beam, then asks it for the gain at the
        ''' longitude; Nothing means the beam has no AG/GSO diagram to evaluate.
        ''' </summary>
        Private Function Retrieve_AGGSO(ByVal beam As cBeamData, ByVal lng As Single) As Nullable(Of Single)
            ' Data is NonSerialized, so it is recreated here when an instance ends up without one.
            If (Data Is Nothing) Then Data = New DataCache

            'Create new gain object if not found:
            Dim AGGSOGain As DataCache.AGGSOCachedGain = Data.lstAGGSOCached.Find(beam)
            If (AGGSOGain Is Nothing) Then
                AGGSOGain = New DataCache.AGGSOCachedGain(beam)
                Data.lstAGGSOCached.Add(AGGSOGain)
            End If

            Return AGGSOGain.CachedAGGSO(lng)
        End Function

        ''' <summary>
        ''' Finds or creates the pattern gain at a station's location for a beam; the first call for
        ''' a pair fixes the Wanted or Interferer mode that is kept.
        ''' </summary>
        Private Function Retrieve_ESPoint(ByVal es As cAssociatedEarthStationData,
                                          ByVal Beam As cBeamData,
                                          ByVal blnWanted As Boolean) As DataCache.ESPoint
            If (Data Is Nothing) Then Data = New DataCache

            'Create new point if not found:
            Dim esPoint As DataCache.ESPoint = Data.lstESPoint.Find(es, Beam)
            If (esPoint Is Nothing) Then
                esPoint = New DataCache.ESPoint(es, Beam, blnWanted)
                Data.lstESPoint.Add(esPoint)
            End If

            Return esPoint
        End Function

        ''' <summary>
        ''' Validates the service area of saGroup in saBeam, then finds or builds the grid of that
        ''' service area sampled with cBeam's pattern. Every failure raises an error or warning and
        ''' returns Nothing; validation runs on every call, before the cache is consulted.
        ''' </summary>
        Private Function Retrieve_ESGrid(ByVal saBeam As cBeamData,
                                         ByVal saGroup As cGroupData,
                                         ByVal cBeam As cBeamData,
                                         ByVal blnWanted As Boolean) As DataCache.ESGrid
            If (Data Is Nothing) Then Data = New DataCache

            Dim SA As interfaceSpaceStationSA = Nothing
            If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
                Return Nothing
            Else
                ' A group without a service area number gets a warning rather than an error.
                If (saGroup.SANumber.HasValue = True) Then
                    SA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
                    If (SA Is Nothing) Then
                        OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & CStr(saGroup.SANumber.Value) & "."))
                        Return Nothing
                    Else
                        ' SA.Test returns an empty string for a usable service area and a message
                        ' otherwise.
                        Dim strTest As String = SA.Test
                        If (strTest <> "") Then
                            OnErrorOccurred(New InterfaceDataEventArgs(saBeam, strTest))
                            Return Nothing
                        End If
                    End If
                Else
                    OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
                    Return Nothing
                End If
            End If

            'Create new grid if not found:
            Dim esGrid As DataCache.ESGrid = Data.lstESGrid.Find(SA, cBeam)
            ' Built at most once per service area and beam; later calls return the same object.
            If (esGrid Is Nothing) Then
                If (cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing) Then
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No beam diagrams found."))
                    Return Nothing
                Else
                    Dim strInvalid As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
                    If (strInvalid = "") Then
                        Try
                            ' Pattern failures while sampling are caught and reported; no grid is
                            ' cached, so the next call tries again.
                            esGrid = New DataCache.ESGrid(SA, cBeam, blnWanted, ct)
                            Data.lstESGrid.Add(esGrid)
                        Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                            OnErrorOccurred(New InterfaceDataEventArgs(cBeam, ex.Message))
                            Return Nothing
                        End Try
                    Else
                        OnErrorOccurred(New InterfaceDataEventArgs(cBeam, strInvalid))
                        Return Nothing
                    End If
                End If
            End If

            Return esGrid
        End Function

        ''' <summary>
        ''' Earth-station off-axis gain at the given angle. A cached helper per station supplies the
        ''' gain; when it fails with an APL or antenna error, the station is switched for good to
        ''' the built-in default pattern with a warning, and later calls for it go straight there.
        ''' </summary>
        Private Function Retrieve_OffAxisGain(ByVal es As cAssociatedEarthStationData, ByVal offaxisAngle As Single) As Nullable(Of Single)

            'Retrieve Receive Gain according to AP8:
            If es.CoAntenna Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(es, "No earth station data found, so this case has been ignored."))
                Return Nothing
            End If

            ' Interpolation and lookup helpers sit in separate lists, so each mode keeps its own
            ' default-pattern flag per station.
            If AssumptionUseESInterpolation = True Then
                'Use interpolation:
                Dim esGain As CommonDataCache.ESInterpolateGain = Data.lstESInterpolate.Find(es)
                If (esGain Is Nothing) Then
                    esGain = New CommonDataCache.ESInterpolateGain(es)
                    Data.lstESInterpolate.Add(esGain)
                End If

                ' Already switched to the default pattern in an earlier call.
                If (esGain.useDefaultPattern = True) Then
                    GoTo DEFAULT_PATTERN
                Else
                    'Retrieve maximum antenna gain of the co-polar beam in the direction of the off axis angle
                    'of the wanted earth station pointed to the constellation.
                    Try
                        Return esGain.Gain(offaxisAngle)

                    Catch ex As CoordinationException
                        ' A CoordinationException is a hard error for this case: no default
                        ' pattern is tried and Nothing is returned.
                        OnErrorOccurred(New InterfaceDataEventArgs(es, ex.Message))
                        Return Nothing
                    Catch ex As ITUAPI.APL.APLException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                        ' Remembered on the helper, so the failing path is not retried for this
                        ' station.
                        esGain.useDefaultPattern = True
                        GoTo DEFAULT_PATTERN
                    Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                        esGain.useDefaultPattern = True
                        GoTo DEFAULT_PATTERN
                    End Try
                End If
            Else
                'Use lookup:
                Dim esGain As CommonDataCache.ESLookupGain = Data.lstESLookup.Find(es)
                If (esGain Is Nothing) Then
                    esGain = New CommonDataCache.ESLookupGain(es)
                    Data.lstESLookup.Add(esGain)
                End If

                ' When the flag is already set, execution skips this If and falls through to the
                ' default pattern label.
                If (esGain.useDefaultPattern = False) Then
                    Try
                        Return esGain.Gain(offaxisAngle)
                    Catch ex As CoordinationException
                        OnErrorOccurred(New InterfaceDataEventArgs(es, ex.Message))
                        Return Nothing
                    Catch ex As ITUAPI.APL.APLException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error code: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                        esGain.useDefaultPattern = True
                        GoTo DEFAULT_PATTERN
                    Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                        OnWarningOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain, error code: " & ex.Message & ", so default pattern used (See Appendix 8)."))
                        esGain.useDefaultPattern = True
                        GoTo DEFAULT_PATTERN
                    End Try
                End If
            End If

' Reached by GoTo from either helper branch, or by falling through from the lookup branch.
DEFAULT_PATTERN:
            Try
                ' The default pattern is built from the earth station's GainMax. A failure here
                ' abandons the case.
                Dim defaultAntenna As New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.AP8_DEFAULT, es.CoAntenna.GainMax, Nothing, Nothing, Nothing)
                ' A new default antenna is built on every call through this path; nothing caches
                ' it.
                Return defaultAntenna.Gain(offaxisAngle)

            Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                OnErrorOccurred(New InterfaceDataEventArgs(es, "Unable to retrieve earth station off axis gain through the default pattern, error code: " & ex.Message & ", so this case has been ignored."))
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns 1, meaning no isolation, unless UsePolarisation is set, in which case the two
        ''' groups' polarisations decide.
        ''' </summary>
        Private Function Retrieve_PolIsolation(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData) As Single
            Dim polIsolation As Single = 1
            'Use polarisation if required by the user, otherwise ignored:
            If Me.UsePolarisation = True Then
                polIsolation = AP8_PolarisationIsolation(vGroup, iGroup)
            End If
            Return polIsolation
        End Function

        ''' <summary>
        ''' Finds the worst downlink result cached for a beam name and frequency, computing it
        ''' through the strapping search on first request; a frequency without a value returns
        ''' Nothing at once.
        ''' </summary>
        Private Function Retrieve_StrappedDownlinkData(ByVal beamName As String,
                                                   ByVal freq As Nullable(Of Single),
                                                   ByVal vNotice As cNoticeData,
                                                   ByVal iNotice As cNoticeData,
                                                   ByVal geoAngle As Single,
                                                   ByVal polIsolation As Single) As DataCache.StrappedDownlinkData
            If (Data Is Nothing) Then Data = New DataCache

            If freq.HasValue Then
                Dim strapRes As DataCache.StrappedDownlinkData = Data.lstStrapDownlink.Find(beamName, freq.Value)

                If (strapRes Is Nothing) Then
                    'Calculate the strapping results if not found:
                    Retrieve_StrappedData(beamName,
                                          FilingData.BeamData.typEmissionDirection.Downlink,
                                          freq.Value, vNotice, iNotice, geoAngle, polIsolation)

                    ' Retrieve_StrappedData stores its results through Cache_StrappedDownlinkData,
                    ' so this second lookup sees them.
                    strapRes = Data.lstStrapDownlink.Find(beamName, freq.Value)

                    'Cache data if not found (ie. data does not exist, therefore add a cached item to indicate)
                    'so that unnecessary calculation is reduced further.
                    If (strapRes Is Nothing) Then
                        ' Placeholder with data Nothing, returned like a real entry, so the search
                        ' is not repeated for the same key; callers then see no strapped result.
                        strapRes = Data.lstStrapDownlink.Add(beamName, freq.Value, Nothing)
                    End If
                End If
                If strapRes Is Nothing Then Return Nothing Else Return strapRes
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Adds the result, or keeps the worse of the stored and the new one for the key.
        ''' </summary>
        Private Sub Cache_StrappedDownlinkData(ByVal beamName As String,
                                                   ByVal freq As Single,
                                                   ByVal res As ResultCaseI_Downlink)
            If (Data Is Nothing) Then Data = New DataCache
            Data.lstStrapDownlink.Add(beamName, freq, res)
        End Sub

        ''' <summary>
        ''' Uplink counterpart of Retrieve_StrappedDownlinkData, with the same on-demand search and
        ''' placeholder.
        ''' </summary>
        Private Function Retrieve_StrappedUplinkData(ByVal beamName As String,
                                                   ByVal freq As Nullable(Of Single),
                                                   ByVal vNotice As cNoticeData,
                                                   ByVal iNotice As cNoticeData,
                                                   ByVal geoAngle As Single,
                                                   ByVal polIsolation As Single) As DataCache.StrappedUplinkData
            If (Data Is Nothing) Then Data = New DataCache

            If freq.HasValue Then
                Dim strapRes As DataCache.StrappedUplinkData = Data.lstStrapUplink.Find(beamName, freq.Value)

                If (strapRes Is Nothing) Then
                    'Calculate the strapping results if not found:
                    Retrieve_StrappedData(beamName,
                                          FilingData.BeamData.typEmissionDirection.Uplink,
                                          freq.Value, vNotice, iNotice, geoAngle, polIsolation)

                    strapRes = Data.lstStrapUplink.Find(beamName, freq.Value)

                    'Cache data if not found (ie. data does not exist, therefore add a cached item to indicate)
                    'so that unnecessary calculation is reduced further.
                    If (strapRes Is Nothing) Then
                        strapRes = Data.lstStrapUplink.Add(beamName, freq.Value, Nothing)
                    End If
                End If
                If strapRes Is Nothing Then Return Nothing Else Return strapRes
            Else
                Return Nothing
            End If

        End Function

        Private Sub Cache_StrappedUplinkData(ByVal beamName As String,
                                                   ByVal freq As Single,
                                                   ByVal res As ResultCaseI_Uplink)
            If (Data Is Nothing) Then Data = New DataCache
            Data.lstStrapUplink.Add(beamName, freq, res)
        End Sub

        Private Sub Retrieve_StrappedData(ByVal beamName As String,
                                          ByVal direction As FilingData.BeamData.typEmissionDirection,
                                          ByVal freq As Single,
                                          ByVal vNotice As cNoticeData,
                                          ByVal iNotice As cNoticeData,
                                          ByVal geoAngle As Single,
                                          ByVal polIsolation As Single)

            If Not (geoAngle < ORB_SEP_LIMIT) Then Exit Sub

            For Each vBeam As cBeamData In vNotice.Beams
                ' Names are compared with =, so the strap's beam name must match the beam's name
                ' exactly.
                If vBeam.Name = beamName AndAlso
                   vBeam.Direction = direction Then
                    For Each iBeam As cBeamData In iNotice.Beams
                        If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) = True Then
                            For Each vGroup As cGroupData In vBeam.Groups
                                'Q1: Conforming system? Yes
                                If (UseVictimConformityWithRR = False) OrElse (CommonRoutines.ConformsWithRR(vGroup) = True) Then
                                    For Each iGroup As cGroupData In iBeam.Groups
                                        'Q2: Conforming system
                                        If (UseInterfererConformityWithRR = False) OrElse (CommonRoutines.ConformsWithRR(iGroup) = True) Then
                                            'Q3: Higher priority? Yes
                                            If (UsePriority = False) OrElse (CommonRoutines.HasPriority(vGroup, iGroup) = True) Then
                                                'Step 4: Frequencies overlap?
                                                If vGroup.Freq.Intersect(iGroup.Freq).Data.Count > 0 Then

                                                    ' Full assignment list for the group pair; only the
                                                    ' assignment matching the strap frequency is
                                                    ' evaluated.
                                                    Dim assignments As List(Of AssignmentData) = AP8_AssignmentData(vGroup, iGroup)
                                                    For Each assignment As AssignmentData In assignments
                                                        ' Exact Single equality between the victim assigned
                                                        ' frequency in MHz and the strap frequency.
                                                        If CType(assignment.vFreq.Assigned(Frequency.enumType.MHz), Single) = freq Then


                                                            'Categorize case according to direction:
                                                            Select Case vBeam.Direction
                                                                Case FilingData.BeamData.typEmissionDirection.Uplink

                                                                    Select Case iBeam.Direction
                                                                        Case FilingData.BeamData.typEmissionDirection.Uplink
                                                                            ' Uplink-uplink pairs: interfering stations are
                                                                            ' evaluated when the victim beam's antenna diagrams
                                                                            ' can be used and the victim group's service area is
                                                                            ' found.
                                                                            Dim txt As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(vGroup.Parent.Diagrams)
                                                                            If txt = "" Then
                                                                                If vGroup.SANumber IsNot Nothing AndAlso vGroup.Parent.Diagrams IsNot Nothing AndAlso vGroup.Parent.Diagrams.FindSA(vGroup.SANumber.Value, True) IsNot Nothing Then
                                                                                    For Each iES As cAssociatedEarthStationData In iGroup.AssociatedEarthStations
                                                                                        For Each iEmiss As cEmissionData In iGroup.Emissions
                                                                                            AP8_CASEI_Uplink(vGroup, iES, iEmiss, geoAngle, assignment.ToAssignmentOverlapData, polIsolation, Nothing, Nothing, True)
                                                                                            ct.ThrowIfCancellationRequested()
                                                                                        Next
                                                                                    Next
                                                                                Else
                                                                                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, "No Service Area found associated with this beam."))

                                                                                End If
                                                                            Else
                                                                                OnErrorOccurred(New InterfaceDataEventArgs(vGroup.Parent, txt))
                                                                            End If

                                                                        Case FilingData.BeamData.typEmissionDirection.Downlink
                                                                            'No Calculation here.
                                                                    End Select

                                                                Case FilingData.BeamData.typEmissionDirection.Downlink
                                                                    Select Case iBeam.Direction
                                                                        Case FilingData.BeamData.typEmissionDirection.Uplink
                                                                            'No Calculation here.
                                                                        Case FilingData.BeamData.typEmissionDirection.Downlink
                                                                            ' Downlink-downlink pairs: victim stations are
                                                                            ' evaluated when the interfering beam's antenna
                                                                            ' diagrams can be used and the victim group's
                                                                            ' service area is found.
                                                                            Dim txt As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(iGroup.Parent.Diagrams)
                                                                            If txt = "" Then
                                                                                If vGroup.SANumber IsNot Nothing AndAlso vGroup.Parent.Diagrams IsNot Nothing AndAlso vGroup.Parent.Diagrams.FindSA(vGroup.SANumber.Value, True) IsNot Nothing Then
                                                                                    For Each es As cAssociatedEarthStationData In vGroup.AssociatedEarthStations
                                                                                        For Each iEmiss As cEmissionData In iGroup.Emissions
                                                                                            'Potential CASE I - Downlink
                                                                                            AP8_CASEI_Downlink(es, iEmiss, geoAngle, assignment.ToAssignmentOverlapData, polIsolation, Nothing, Nothing, True)
                                                                                            ct.ThrowIfCancellationRequested()
                                                                                        Next
                                                                                    Next
                                                                                Else
                                                                                    OnErrorOccurred(New InterfaceDataEventArgs(vGroup, "No Service Area found associated with this group."))
                                                                                End If
                                                                            Else
                                                                                OnErrorOccurred(New InterfaceDataEventArgs(iGroup.Parent, txt))
                                                                            End If
                                                                    End Select

                                                            End Select
                                                        End If
                                                        ct.ThrowIfCancellationRequested()
                                                    Next
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If

            Next

        End Sub

#End Region

#Region "Static routines"

        ''' <summary>
        ''' Pairs each victim frequency of the group with an overlapping interfering frequency and
        ''' attaches the strap and NGMA entry that apply. A victim frequency is strapped when a
        ''' strap in its notice names the victim beam in that beam's direction at that frequency in
        ''' MHz and an NGMA range covers the strap ID. Without restricted, each strap ID yields at
        ''' most one assignment and the whole group pair at most one unstrapped assignment.
        ''' </summary>
        Public Shared Function AP8_AssignmentData(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, Optional ByVal restricted As Frequencies = Nothing) As List(Of AssignmentData)
            Dim objList As New List(Of AssignmentData)
            ' Records strap IDs already used, plus Nothing for the unstrapped assignment, across
            ' all victim frequencies.
            Dim lstStrapUsed As New List(Of Nullable(Of Integer))

            Dim vFreqs As List(Of Frequency) = vGroup.Freq.Data
            ' Sorting both lists makes "first overlapping" mean the first in the order Frequency's
            ' comparison defines; Sort works on the list that Data returns.
            vFreqs.Sort()

            Dim iFreqs As List(Of Frequency) = iGroup.Freq.Data
            iFreqs.Sort()

            Dim restrictedFreqs As List(Of Frequency) = Nothing
            If (restricted IsNot Nothing) Then
                restrictedFreqs = restricted.Data
                restrictedFreqs.Sort()
            End If

            For Each vFreq As Frequency In vFreqs

                Dim blnFound As Boolean = False

                ' The strap search only runs when the victim notice has both straps and NGMA
                ' entries.
                If vGroup.Parent.Parent.Straps.Count > 0 AndAlso vGroup.Parent.Parent.NGMAs.Count > 0 Then
                    For Each objStrap As cStrapData In vGroup.Parent.Parent.Straps
                        Dim objNGMA As cNGMAData = Nothing

                        'Find NGMA for the frequency of the beam of the victim group:
                        Select Case vGroup.Parent.Direction
                            Case FilingData.BeamData.typEmissionDirection.Uplink
                                ' For an uplink victim beam the strap's uplink beam name and
                                ' frequency must match; for a downlink beam, the downlink fields
                                ' below.
                                If objStrap.StrapID IsNot Nothing AndAlso
                                objStrap.BeamUp = vGroup.Parent.Name AndAlso
                                objStrap.FreqUp = Convert.ToSingle(vFreq.Assigned(Frequency.enumType.MHz)) Then
                                    For Each objNGMAtoUse As cNGMAData In vGroup.Parent.Parent.NGMAs
                                        ' First NGMA entry whose inclusive range contains the
                                        ' strap ID; for example From 1 and To 5 cover strap 3.
                                        If objNGMAtoUse.StrapID_From IsNot Nothing AndAlso objNGMAtoUse.StrapID_To IsNot Nothing AndAlso
                                        objNGMAtoUse.StrapID_From <= objStrap.StrapID AndAlso
                                        objNGMAtoUse.StrapID_To >= objStrap.StrapID Then
                                            objNGMA = objNGMAtoUse
                                            Exit For
                                        End If
                                    Next
                                End If

                            Case FilingData.BeamData.typEmissionDirection.Downlink
                                If objStrap.StrapID IsNot Nothing AndAlso
                                objStrap.BeamDown = vGroup.Parent.Name AndAlso
                                objStrap.FreqDown = Convert.ToSingle(vFreq.Assigned(Frequency.enumType.MHz)) Then
                                    For Each objNGMAtoUse As cNGMAData In vGroup.Parent.Parent.NGMAs
                                        If objNGMAtoUse.StrapID_From IsNot Nothing AndAlso objNGMAtoUse.StrapID_To IsNot Nothing AndAlso
                                        objNGMAtoUse.StrapID_From <= objStrap.StrapID AndAlso
                                        objNGMAtoUse.StrapID_To >= objStrap.StrapID Then
                                            objNGMA = objNGMAtoUse
                                            Exit For
                                        End If
                                    Next
                                End If


                        End Select

                        ' An NGMA found for any strap marks this victim frequency as strapped,
                        ' even when the strap ID was already used and no new assignment is added.
                        If objNGMA IsNot Nothing Then
                            blnFound = True

                            'Find the first frequency with the strap ID:
                            If lstStrapUsed.Contains(objStrap.StrapID) = False Then
                                For Each iFreq As Frequency In iFreqs
                                    If vFreq.IsOverlap(iFreq) = True Then
                                        Dim overlap As Frequency = vFreq.Intersect(iFreq)
                                        If restrictedFreqs Is Nothing Then
                                            ' Only the first overlapping interfering frequency is
                                            ' taken; Exit For leaves the interferer loop.
                                            objList.Add(New AssignmentData(vFreq, iFreq, overlap, objStrap, objNGMA))
                                            lstStrapUsed.Add(objStrap.StrapID)
                                            Exit For
                                        Else
                                            ' The overlap is narrowed to the first restriction
                                            ' band it meets.
                                            For Each restrictedFreq As Frequency In restrictedFreqs
                                                If overlap.IsOverlap(restrictedFreq) = True Then
                                                    Dim overlap2 As Frequency = overlap.Intersect(restrictedFreq)


                                                    objList.Add(New AssignmentData(vFreq, iFreq, overlap2, objStrap, objNGMA))
                                                    lstStrapUsed.Add(objStrap.StrapID)
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    Next
                End If

                'If no NGMA could be found which results from a strap, then assume no strapping.
                If blnFound = False Then
                    ' The Nothing marker lets only the first unstrapped victim frequency with an
                    ' overlap produce an assignment. Example: two unstrapped victim frequencies
                    ' that both overlap the interferer give a single assignment, for the first in
                    ' sorted order.
                    If lstStrapUsed.Contains(Nothing) = False Then
                        For Each iFreq As Frequency In iFreqs
                            If vFreq.IsOverlap(iFreq) = True Then
                                Dim overlap As Frequency = vFreq.Intersect(iFreq)
                                If restrictedFreqs Is Nothing Then
                                    ' Strap and NGMA are Nothing, which later selects the plain
                                    ' per-case events instead of overall results.
                                    objList.Add(New AssignmentData(vFreq, iFreq, overlap, Nothing, Nothing))
                                    lstStrapUsed.Add(Nothing)
                                    Exit For
                                Else
                                    For Each restrictedFreq As Frequency In restrictedFreqs
                                        If overlap.IsOverlap(restrictedFreq) = True Then
                                            Dim overlap2 As Frequency = overlap.Intersect(restrictedFreq)

                                            objList.Add(New AssignmentData(vFreq, iFreq, overlap2, Nothing, Nothing))
                                            lstStrapUsed.Add(Nothing)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' Order follows the sorted victim frequencies, with strapped entries for a frequency
            ' ahead of any unstrapped one.
            Return objList
        End Function

        ''' <summary>
        '''     Calculates the Topocentric angle from a Constellation to the line of an Earth-Station and the associated Satellite
        '''     Beam.
        ''' </summary>
        ''' <param name="d1">Distance between Earth Station and Space Station</param>
        ''' <param name="d2">Distance between Satellite and Space Station</param>
        ''' <param name="geoangsep">Geocentric Angular Separation between Satellite and Emitting Space Station</param>
        ''' <returns>Topocentric Angle</returns>
        ''' <remarks></remarks>
        Public Shared Function AP8_TopocentricAngle(ByVal d1 As Single, ByVal d2 As Single, ByVal geoangsep As Single) As Single
            ' Law-of-cosines angle at the station between the two satellites, with the
            ' satellite-to-satellite distance of AP8_DistanceSattoSat as third side. Math.Min caps
            ' the cosine at 1 so rounding cannot push Acos to NaN. Example: zero separation with
            ' d1 equal to d2 gives cosine 1 and an angle of 0 degrees.
            Return Math.Acos(Math.Min(((d1 ^ 2 + d2 ^ 2 - (84332 * Math.Sin(geoangsep * (Math.PI / 180) / 2)) ^ 2) / (2 * d1 * d2)), 1)) * (180 / Math.PI)
        End Function

        ''' <summary>
        '''     Calculates the Free Space Loss, in dB, due to both the carrier frequency and the path length between the SS and
        '''     the ES.
        ''' </summary>
        ''' <param name="freq">Carrier Frequency in MHz.</param>
        ''' <param name="d">Path Length in km</param>
        ''' <returns>Free Space Loss in dB</returns>
        ''' <remarks></remarks>
        Public Shared Function AP8_FreeSpaceLoss(ByVal freq As Single, ByVal d As Single) As Single
            ' Math.Max keeps the distance at least 1 so Log10 stays finite. Example: 12000 MHz
            ' over 35795 km gives 20 × (4.0792 + 4.5538) + 32.45 ≈ 205.1 dB.
            Return 20 * (Math.Log10(freq) + Math.Log10(Math.Max(d, 1))) + 32.45
        End Function

        ''' <summary>
        '''     Calculates the Distance between and Earth-Station and a Space-Station.
        ''' </summary>
        ''' <param name="satlong">Longitude of Satellite</param>
        ''' <param name="esLocation">Earth Station Location (Longitude/Latitude)</param>
        ''' <returns>Distance between Satellite and Earth station</returns>
        ''' <remarks></remarks>
        Public Shared Function AP8_DistanceEStoSat(ByVal satlong As Single, ByVal esLocation As PointF) As Single
            Dim DeltaLong As Double = (satlong - esLocation.X) * (Math.PI / 180)
            If DeltaLong > 180 Then
                DeltaLong = DeltaLong - 360
                If DeltaLong < -180 Then
                    DeltaLong = DeltaLong + 360
                End If
            End If
            ' Earth-centred angle between the station and the sub-satellite point, from the
            ' station latitude and the longitude difference.
            Dim EarthCentredAngle As Double = Math.Acos(Math.Cos(esLocation.Y * (Math.PI / 180)) * Math.Cos(DeltaLong))
            ' Example: a station at the satellite's longitude on latitude zero gives an angle of
            ' 0, so the distance is 42644 × sqrt(1 − 0.2954) ≈ 35795 km, the smallest value this
            ' formula returns.
            Return CType(42644 * (Math.Pow(1 - (0.2954 * Math.Cos(EarthCentredAngle)), 0.5)), Single)
        End Function


        ''' <summary>
        '''     Calculates the distance, inkm, between tWO Space Stations.
        ''' </summary>
        ''' <param name="geoangsep">Geocentric Angular Separation between Satellites</param>
        ''' <returns>Distance between Satellites, in km</returns>
        ''' <remarks></remarks>
        Public Shared Function AP8_DistanceSattoSat(ByVal geoangsep As Single) As Single
            ' Example: 60 degrees gives 84332 × sin 30° = 42166 km; 0 degrees gives 0, which
            ' AP8_FreeSpaceLoss then treats as 1 km.
            Return 84332 * Math.Sin(geoangsep * (Math.PI / 180) / 2)
        End Function

        ''' <summary>
        ''' Returns the linear factor Result.DeltaT divides by; every pair not listed, including
        ''' same-hand circular or two linear groups, gets 1.
        ''' </summary>
        Public Shared Function AP8_PolarisationIsolation(ByVal vGroup As cGroupData, ByVal iGroup As cGroupData) As Single

            'The polarisation isolation taking into account the polarisation of the receiving station. Delta Xp is
            'equal to 6dB (i.e. 4) for opposite circularly polarized emissions. In cases where one station is
            'circularly polarized and the other is linearly polarized, Delta Xp is set to 1.4.
            If vGroup.Polarization = FilingData.GroupData.typPolarisation.LeftHandCircular AndAlso
                iGroup.Polarization = FilingData.GroupData.typPolarisation.RightHandCircular Then

                ' Either order of opposite circular senses gives 4.
                Return 4
            ElseIf iGroup.Polarization = FilingData.GroupData.typPolarisation.LeftHandCircular AndAlso
                    vGroup.Polarization = FilingData.GroupData.typPolarisation.RightHandCircular Then

                Return 4
            ElseIf ((vGroup.Polarization = FilingData.GroupData.typPolarisation.LeftHandCircular OrElse
                    vGroup.Polarization = FilingData.GroupData.typPolarisation.RightHandCircular) AndAlso
                    (iGroup.Polarization = FilingData.GroupData.typPolarisation.Linear OrElse
                    iGroup.Polarization = FilingData.GroupData.typPolarisation.VerticalLinear OrElse
                    iGroup.Polarization = FilingData.GroupData.typPolarisation.HorizonalLinear)) Then

                ' A circular victim with any of the three linear kinds gives 1.4, and the next
                ' branch covers the reverse.
                Return 1.4
            ElseIf ((iGroup.Polarization = FilingData.GroupData.typPolarisation.LeftHandCircular OrElse
                    iGroup.Polarization = FilingData.GroupData.typPolarisation.RightHandCircular) AndAlso
                    (vGroup.Polarization = FilingData.GroupData.typPolarisation.Linear OrElse
                    vGroup.Polarization = FilingData.GroupData.typPolarisation.VerticalLinear OrElse
                    vGroup.Polarization = FilingData.GroupData.typPolarisation.HorizonalLinear)) Then

                Return 1.4
            Else
                ' Any other combination, including unset polarisations, leaves DeltaT unchanged.
                Return 1
            End If
        End Function

#End Region

    End Class

End Namespace
