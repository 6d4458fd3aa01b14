' Earth-station antenna patterns that report gain against off-axis angle through
' interfaceEarthStationAntenna. OffAxisGain holds one angle/gain sample. Custom keeps a list of
' samples and answers gain or angle queries by linear interpolation between neighbouring samples.
' APL hands each query to the ITU APL library: Main.ITU_REFDB_ANT_TYPE maps its pattern code to an
' APL pattern name, and Main.ITU_APL evaluates that pattern. Both types can produce a log-spaced
' gain table with lstGain, and APL.ToCustom freezes such a table into a Custom whose later lookups
' no longer touch the ITU components.
Imports ITUAPI.ApixTable
Imports ITUAPI.ARepeaterConstRad
Imports System.Math

Namespace Antenna_EarthStation

''' <summary>
''' An off-axis angle and gain pair
''' </summary>
<Serializable()> Public Class OffAxisGain
    Implements IComparable(Of OffAxisGain)

    Public angle As Single
    Public gain As Single

    Public Sub New(ByVal _angle As Single, _gain As Single)
        angle = _angle
        gain = _gain
    End Sub

    ''' <summary>
    ''' Orders by angle only, so List.Sort puts samples in the ascending-angle order Custom's
    ''' interpolation expects; two samples with equal angle but different gain compare as equal here
    ''' yet differ under Equals.
    ''' </summary>
    Public Function CompareTo(other As OffAxisGain) As Integer Implements IComparable(Of OffAxisGain).CompareTo
        Return angle.CompareTo(other.angle)
    End Function

    Public Function Clone() As OffAxisGain
        Return New OffAxisGain(angle, gain)
    End Function

    ''' <summary>
    ''' Equals override.  Basically, don't compare obj's - compare data
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Compares both fields by value; any other object type falls back to Object.Equals
        ' reference comparison.
        If TypeOf obj Is OffAxisGain Then
            Dim other As OffAxisGain = DirectCast(obj, OffAxisGain)
            If other.angle <> Me.angle Then Return False
            If other.gain <> Me.gain Then Return False
            Return True
        End If
        Return MyBase.Equals(obj)
    End Function

End Class

''' <summary>
''' A custom antenna type for user-specified antenna characteristics.
''' </summary>
<Serializable()> Public Class Custom
    Implements interfaceEarthStationAntenna
    Implements ICloneable

    ''' <summary>
    ''' Name is part of equality and ToString. Data is expected in ascending angle with gain falling
    ''' as angle grows, since InterpolateGain scans for the first larger angle and
    ''' InterpolateOffAxis for the first smaller gain.
    ''' </summary>
    Public Name As String

    ''' <summary>
    ''' Offaxis-gain pairs for the antenna characteristics
    ''' </summary>
    ''' <remarks></remarks>
    Public Data As List(Of OffAxisGain)

    ''' <summary>
    ''' Sets up the local data list
    ''' </summary>
    Public Sub New()
        ' Data starts empty rather than Nothing, so Clone can add to it directly; callers may
        ' still replace it with Nothing, which the lookups and Clone treat as no data.
        Me.Data = New List(Of OffAxisGain)
    End Sub

#Region "Inherited Functions"
    ''' <summary>
    ''' Returns the offaxis angle for a given gain value.  This is used only for
    ''' Custom antennas, which are optimized for reverse gain lookup
    ''' </summary>
    ''' <param name="curGain"></param>
    ''' <returns></returns>
    Public Function OffAxisFromGain(curGain As Single) As Double?
        ' Widens the Single? result to Double?; Nothing (no data, or a requested gain below every
        ' sample's gain) passes through as Nothing.
        Dim ret As Single? = Me.InterpolateOffAxis(curGain)
        If ret Is Nothing Then
            Return Nothing
        Else
            Return ret
        End If
    End Function

    ''' <summary>
    ''' VB names are case-insensitive, so this overrides Object.Equals. Two antennas match when
    ''' their names agree and Data holds equal samples in the same order; both lists being Nothing
    ''' also matches, but Nothing against an empty list does not.
    ''' </summary>
    Public Overrides Function equals(obj As Object) As Boolean
        If TypeOf obj Is Custom Then
            Dim other As Custom = DirectCast(obj, Custom)
            If other.Name <> Me.Name Then Return False
            If Me.Data IsNot Nothing Then
                If other.Data Is Nothing Then Return False
                If Me.Data.Count <> other.Data.Count Then
                    Return False
                End If
                For index As Integer = 0 To Me.Data.Count - 1
                    If Not Me.Data(index).Equals(other.Data(index)) Then
                        Return False
                    End If
                Next
            Else
                If other.Data IsNot Nothing Then Return False
            End If
            other = Nothing
            Return True
        End If
        Return MyBase.Equals(obj)
    End Function

    ''' <summary>
    ''' Given an offaxis angle, returns the gain
    ''' </summary>
    ''' <param name="offAxisAngle">The angle to return the gain for</param>
    Private Function InterpolateGain(ByVal offAxisAngle As Single) As Single?
        ' Walks the samples in order and stops at the first whose angle reaches offAxisAngle. An
        ' exact hit returns its gain, and an angle below the first sample clamps to the first
        ' gain. Otherwise the gain is interpolated linearly from the previous sample.
        Dim gainVal As Single? = Nothing

        'see if there is any data to process
        If Me.Data IsNot Nothing AndAlso Me.Data.Count > 0 Then

            'try to find spot that matches the angle
            For count As Integer = 0 To Me.Data.Count - 1
                With Me.Data.Item(count)
                    If .angle = offAxisAngle Then
                        gainVal = .gain
                        Exit For

                    ElseIf .angle > offAxisAngle Then
                        'if this is the first data set, return this gain 
                        If count = 0 Then
                            gainVal = .gain
                            Exit For
                        Else
                            'if the angle is above, then it should be interpolated
                            Dim above As New OffAxisGain(Me.Data.Item(count - 1).angle, Me.Data.Item(count - 1).gain)
                            Dim below As New OffAxisGain(Me.Data.Item(count).angle, Me.Data.Item(count).gain)
                            ' E.g. samples (0,40) and (10,20) at 5 degrees give
                            ' (5-0)/(10-0)*(20-40)+40 = 30; "above" is the previous sample and
                            ' "below" the current one.
                            gainVal = ((offAxisAngle - above.angle) / (below.angle - above.angle)) * (below.gain - above.gain) + above.gain
                            Exit For
                        End If
                    End If
                End With
            Next

            'if the gain was not found, take the max value
            If gainVal Is Nothing Then
                ' No sample had a larger angle, so angles past the last sample clamp to its gain;
                ' with Nothing or empty Data, gainVal stays Nothing.
                gainVal = Me.Data.Last.gain
            End If

        End If

        Return gainVal
    End Function

    ''' <summary>
    ''' Given a specified gain value, returns the offaxis angle.  This is necessary
    ''' for the custom type antenna, which has a list of gain values ordered by
    ''' offaxis angle
    ''' </summary>
    ''' <param name="gain">The gain needed to lookup the offaxis angle for.</param>
    ''' <remarks></remarks>
    Private Function InterpolateOffAxis(ByVal gain As Single) As Single?
        ' Mirror of InterpolateGain keyed on gain: it stops at the first sample whose gain is at
        ' or below the target, relying on gain falling as the list goes on.
        Dim retVal As Single? = Nothing

        'see if there is any data to process
        If Me.Data IsNot Nothing AndAlso Me.Data.Count > 0 Then

            'try to find spot that matches the gain
            For count As Integer = 0 To Me.Data.Count - 1
                With Me.Data.Item(count)
                    If .gain = gain Then
                        retVal = .angle
                        Exit For

                    ElseIf .gain < gain Then
                        'if this is the first data set, return this gain 
                        If count = 0 Then
                            ' The first sample is already weaker than requested, so the gain lies
                            ' above the list and the first angle is returned.
                            retVal = .angle
                            Exit For
                        Else
                            'if the gain is below, then it should be interpolated
                            Dim above As New OffAxisGain(Me.Data.Item(count - 1).angle, Me.Data.Item(count - 1).gain)
                            Dim below As New OffAxisGain(Me.Data.Item(count).angle, Me.Data.Item(count).gain)
                            ' E.g. samples (0,40) and (10,20) with gain 30 give
                            ' (30-40)/(20-40)*(10-0)+0 = 5 degrees.
                            retVal = ((gain - above.gain) / (below.gain - above.gain)) * (below.angle - above.angle) + above.angle
                            Exit For
                        End If
                    End If
                End With
            Next
        End If

        ' Unlike InterpolateGain there is no clamp past the end: a gain below every sample's gain
        ' leaves retVal Nothing.
        Return retVal
    End Function

    Public Function GainMax() As Single? Implements interfaceEarthStationAntenna.GainMax
        ' Returns the interpolated gain at boresight: the gain of an exact 0-degree sample, or
        ' else the first sample's gain when the list starts above 0. It does not search for the
        ' largest gain.
        Return Me.Gain(0)
    End Function

    Public Function Gain(offaxisAngle As Single) As Single? Implements interfaceEarthStationAntenna.Gain
        Return Me.InterpolateGain(offaxisAngle)
    End Function


    ''' <summary>
    ''' Samples about resolution+1 angles spaced evenly in log10 between min and max, so 0 &lt; min
    ''' &lt; max is expected, with a 0-degree point before them and a point at max after. With the
    ''' defaults the exponent runs from -2 to about 2.255 in steps of about 0.0426. Returns Nothing
    ''' when there is no data.
    ''' </summary>
    Public Function lstGain(objProgress As IProgress(Of Coordination.ProgressEventArgs),
                            ct As Threading.CancellationToken,
                            Optional min As Single = 0.01, Optional max As Single = 180,
                            Optional resolution As Integer = 100) As List(Of OffAxisGain) Implements interfaceEarthStationAntenna.lstGain

        ''only make sense of the list if there is data.
        If Me.Data IsNot Nothing AndAlso Me.Data.Count > 0 Then

            Dim ret As New List(Of OffAxisGain)

            'first, grab the max gain, and add to the list
            Dim max_gain As Single? = Me.Gain(0)
            If max_gain IsNot Nothing Then
                ret.Add(New OffAxisGain(0, max_gain))
            End If

            Dim start As Double = Log10(min) 'starts at min
            Dim [stop] As Double = Log10(max) 'stops at max
            ' Progress is reported every progInterval steps: resolution 100 gives an interval of 1
            ' (every step) and 1000 gives 10.
            Dim progInterval As Integer = Math.Max(1, CInt(resolution / 100))
            For x As Double = start To [stop] Step ([stop] - start) / (resolution)
                If objProgress IsNot Nothing Then
                    ' Recovers the step number from x; e.g. x at the midpoint of the range gives
                    ' resolution/2, reported as 50 percent.
                    Dim stepIndex As Integer = CInt((x - start) * resolution / ([stop] - start))
                    If stepIndex Mod progInterval = 0 Then
                        objProgress.Report(New Coordination.ProgressEventArgs(CInt(stepIndex * 100 / resolution), ""))
                    End If
                End If
                Dim cur As Single = 10 ^ x
                Dim gainCur As Single? = Me.Gain(cur)
                If gainCur IsNot Nothing Then
                    ret.Add(New OffAxisGain(cur, gainCur))
                End If
                ' Cancellation is checked after each sample, so a cancelled token throws
                ' OperationCanceledException and no partial list is returned.
                ct.ThrowIfCancellationRequested()
            Next

            'lastly, to finish off the loop, add the final if necessary
            max_gain = Me.Gain(max)
            If max_gain IsNot Nothing Then
                ret.Add(New OffAxisGain(max, max_gain))
            End If

            Return ret
        Else
            Return Nothing
        End If
    End Function

    Public Function Clone() As interfaceEarthStationAntenna Implements interfaceEarthStationAntenna.Clone

        ' Makes a deep copy: a fresh Custom with each sample cloned, so edits to the copy's points
        ' never reach this instance. A source whose Data is Nothing yields a clone with an empty
        ' list.
        Dim ret As New Custom()
        With ret

            'name
            .Name = Me.Name

            'add in all of the points
            If Me.Data IsNot Nothing AndAlso Me.Data.Count > 0 Then
                For Each ogItem As OffAxisGain In Me.Data
                    .Data.Add(ogItem.Clone())
                Next
            End If

        End With

        Return ret
    End Function
#End Region

#Region "Non - Inherited"
    Public Function Test() As String Implements interfaceEarthStationAntenna.Test
        ' Custom needs no external components, so there is never a problem to report; APL.Test
        ' returns the same empty string when its checks pass.
        Return ""
    End Function

    Public Function ICloneAble_Clone() As Object Implements System.ICloneable.Clone
        ' Returns the same deep copy as the interface Clone.
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' Shadows, not Overrides: called through an Object reference, the base Object.ToString runs
    ''' instead.
    ''' </summary>
    Public Shadows Function ToString() As String Implements interfaceEarthStationAntenna.ToString
        Return "Custom Antenna: " & Me.Name
    End Function

    Public Function ToCustom() As Custom Implements interfaceEarthStationAntenna.ToCustom
        ' Returns this instance itself, not a copy, so changes made through the result alter this
        ' antenna.
        Return Me
    End Function
#End Region

End Class

''' <summary>
''' Holds the parameters for an ITU reference pattern identified by intCode and computes gains
''' through the APL library. The library's per-pattern parameter properties decide which of these
''' fields must be present.
''' </summary>
<Serializable()> Public Class APL
    Implements interfaceEarthStationAntenna
    Implements ICloneable

    ''' <summary>
    ''' do we use the copolar curve?
    ''' </summary>
    Public blnCoPolar As Boolean = True

    ''' <summary>
    ''' ITU internal enumeration for the APL antenna type
    ''' </summary>
    Public intCode As Integer? = Nothing

    ''' <summary>
    ''' Maximum main lobe gain value
    ''' </summary>
    Public sngGainMax As Single? = Nothing

    ''' <summary>
    ''' 3 dB Beamwidth
    ''' </summary>
    Public sngBeamWidth As Single? = Nothing

    ''' <summary>
    ''' Antenna efficiency %
    ''' </summary>
    Public sngEfficiency As Single? = Nothing

    ''' <summary>
    ''' Diameter of Antenna [m]
    ''' </summary>
    Public sngDiameter As Single? = Nothing

    ''' <summary>
    ''' Test's result cache. The fields are NonSerialized, so a deserialized or cloned instance
    ''' starts uncached and Test recomputes; once cached, the result is not refreshed when intCode
    ''' or the ITU components change.
    ''' </summary>
    <NonSerialized()> Private strTest As String
    <NonSerialized()> Private cachedTest As Boolean = False
    <NonSerialized()> Private cachedInput As ITUAPI.APL.sInputData = Nothing

    Public Sub New()
    End Sub

    Public Sub New(ByVal _blnCoPolar As Boolean, ByVal _code As Integer?, ByVal _gainMax As Single?, _beamwidth As Single?, _efficiency As Single?, _diameter As Single?)
        Me.intCode = _code
        Me.sngGainMax = _gainMax
        Me.sngBeamWidth = _beamwidth
        Me.sngEfficiency = _efficiency
        Me.sngDiameter = _diameter
        Me.blnCoPolar = _blnCoPolar
    End Sub

    ''' <summary>
    ''' Sets each ByRef flag when the pattern for intCode marks that input APC_Required. It reads
    ''' the same property positions InitializeAPLData uses: 0 gain max, 2 diameter, 3 frequency, 4
    ''' efficiency, 7 beamwidth. It throws through LookupAPLName when the code or reference database
    ''' is missing.
    ''' </summary>
    Public Sub DataNeeded(ByRef blnGainMax As Boolean, ByRef blnDiameter As Boolean,
                ByRef blnFreq As Boolean, ByRef blnEfficiency As Boolean, ByRef blnBeamwidth As Boolean)
        Dim strAplName As String = Me.LookupAPLName(intCode)
        Dim data As List(Of ITUAPI.APL.enumParProp) = Main.ITU_APL.GetParamProperties(strAplName, Nothing)

        blnGainMax = data(0) = ITUAPI.APL.enumParProp.APC_Required
        blnDiameter = data(2) = ITUAPI.APL.enumParProp.APC_Required
        blnFreq = data(3) = ITUAPI.APL.enumParProp.APC_Required
        blnEfficiency = data(4) = ITUAPI.APL.enumParProp.APC_Required
        blnBeamwidth = data(7) = ITUAPI.APL.enumParProp.APC_Required
    End Sub


#Region "Inherited Functions"

    ''' <summary>
    ''' Looks up the APL pattern name for intCode and returns the library's pattern properties for
    ''' it; lookup failures throw as in LookupAPLName.
    ''' </summary>
    Public Function GetPatternProperties() As ITUAPI.APL.sPatternProperties

        Dim strAplName As String = Me.LookupAPLName(intCode)
        Return Main.ITU_APL.GetPatternProperties(strAplName, Nothing)

    End Function

    ''' <summary>
    ''' Compares all six parameters; Nullable Equals treats two Nothing values as equal, so unset
    ''' fields match each other. The cached Test state is not part of equality.
    ''' </summary>
    Public Overrides Function equals(obj As Object) As Boolean
        If TypeOf obj Is APL Then
            Dim other As APL = DirectCast(obj, APL)
            If other.blnCoPolar <> Me.blnCoPolar Then Return False
            If Not other.intCode.Equals(Me.intCode) Then Return False
            If Not other.sngGainMax.Equals(Me.sngGainMax) Then Return False
            If Not other.sngBeamWidth.Equals(Me.sngBeamWidth) Then Return False
            If Not other.sngEfficiency.Equals(Me.sngEfficiency) Then Return False
            If Not other.sngDiameter.Equals(Me.sngDiameter) Then Return False
            other = Nothing
            Return True
        Else
            Return MyBase.Equals(obj)
        End If
    End Function
    ''' <summary>
    ''' Initializes the apl / srdb structures in preperation for the calucaltion.  This will
    ''' be called for every individual off-axis gain calculation
    ''' </summary>
    ''' <param name="patternName"></param>
    ''' <remarks></remarks>
    Private Function InitializeAPLData(ByVal patternName As String, ByVal offaxisAngle As Single) As ITUAPI.APL.sInputData
        ' Builds one APL input record. For each property position the library marks required, it
        ' copies the matching field or throws when that field is unset. Beamlet gain and frequency
        ' have no field here, so a pattern requiring either always throws. Inputs that are not
        ' required keep the record's defaults.
        Dim APLData As ITUAPI.APL.sInputData
        If Main.ITU_APL Is Nothing Then Throw New Antenna_EarthStationException("ITU APL software not installed, or not working correctly.")

        Dim propList As List(Of ITUAPI.APL.enumParProp) = Main.ITU_APL.GetParamProperties(patternName, Nothing)
        Dim specificCount As Integer = Main.ITU_APL.GetSpecificParCount(patternName, Nothing)

        APLData = New ITUAPI.APL.sInputData

        'gain max
        If propList(0) = ITUAPI.APL.enumParProp.APC_Required Then
            If Me.sngGainMax.HasValue Then
                APLData.GainMax = Me.sngGainMax.Value
            Else
                Throw New Antenna_EarthStationException("Gain Max has no value, but it is required.")
            End If
        End If

        'beamlet gain
        If propList(1) = ITUAPI.APL.enumParProp.APC_Required Then
            Throw New Antenna_EarthStationException("No beamlet value")
        End If

        'diameter
        If propList(2) = ITUAPI.APL.enumParProp.APC_Required Then
            If Me.sngDiameter.HasValue Then
                APLData.Diameter = Me.sngDiameter.Value
            Else
                Throw New Antenna_EarthStationException("Diameter has no value, but it is required.")
            End If
        End If

        'operating frequency
        If propList(3) = ITUAPI.APL.enumParProp.APC_Required Then
            Throw New Antenna_EarthStationException("Frequency has no value, but it is required.")
        End If

        'efficiency
        If propList(4) = ITUAPI.APL.enumParProp.APC_Required Then
            If Me.sngEfficiency.HasValue Then
                APLData.Efficiency = Me.sngEfficiency.Value
            Else
                Throw New Antenna_EarthStationException("Efficiency has no value, but it is required.")
            End If
        End If

        'pattern specific parameters
        If propList(5) = ITUAPI.APL.enumParProp.APC_Required Then
            ' The number of pattern-specific parameters reported by the library picks which
            ' specific struct to build; counts other than these three leave SpecificParam unset.
            Select Case specificCount
                Case 11
                    If Main.ITU_REFDB_ANT_TYPE Is Nothing Then
                        Throw New Antenna_EarthStationException("ITU Space Reference Database not linked correctly.")
                    Else
                        If Me.intCode.HasValue Then
                            With Main.ITU_REFDB_ANT_TYPE.LookupFromKey(Of Integer)("pattern_id",
                                                                                   Me.intCode.Value)
                                Dim var As New ITUAPI.APL.sEarthSpecificStruct
                                Dim coefA As String = ""
                                ' Each coefficient and phi1 is copied from the reference database
                                ' row only when present and non-empty, so blank columns keep the
                                ' struct's default.
                                If .Item("coefa") IsNot Nothing Then coefA = .Item("coefa").ToString
                                If coefA <> "" Then var.coefA = coefA
                                Dim coefB As String = ""
                                If .Item("coefb") IsNot Nothing Then coefB = .Item("coefb").ToString
                                If coefB <> "" Then var.coefB = coefB
                                Dim coefC As String = ""
                                If .Item("coefc") IsNot Nothing Then coefC = .Item("coefc").ToString
                                If coefC <> "" Then var.coefC = coefC
                                Dim coefD As String = ""
                                If .Item("coefd") IsNot Nothing Then coefD = .Item("coefd").ToString
                                If coefD <> "" Then var.coefD = coefD
                                Dim phi1 As String = ""
                                If .Item("phi1") IsNot Nothing Then phi1 = .Item("phi1").ToString
                                If phi1 <> "" Then var.phi1 = phi1

                                APLData.SpecificParam = var
                            End With
                        Else
                            ' Without a pattern code there is no database row to read, so an empty
                            ' struct is passed.
                            APLData.SpecificParam = New ITUAPI.APL.sEarthSpecificStruct
                        End If

                    End If
                Case 13
                    APLData.SpecificParam = New ITUAPI.APL.sEarthSpecificDgsoStruct
                Case 14
                    If Main.ITU_REFDB_ANT_TYPE Is Nothing Then
                        Throw New Antenna_EarthStationException("ITU Space Reference Database not linked correctly.")
                    Else
                        If Me.intCode.HasValue Then
                            With Main.ITU_REFDB_ANT_TYPE.LookupFromKey(Of Integer)("pattern_id",
                                                                                   Me.intCode.Value)
                                Dim var As New ITUAPI.APL.sEarthSpecificThetaStruct
                                Dim coefA As String = ""
                                ' Same copying rule as the case above, into the theta variant of
                                ' the struct.
                                If .Item("coefa") IsNot Nothing Then coefA = .Item("coefa").ToString
                                If coefA <> "" Then var.coefA = coefA
                                Dim coefB As String = ""
                                If .Item("coefb") IsNot Nothing Then coefB = .Item("coefb").ToString
                                If coefB <> "" Then var.coefB = coefB
                                Dim coefC As String = ""
                                If .Item("coefc") IsNot Nothing Then coefC = .Item("coefc").ToString
                                If coefC <> "" Then var.coefC = coefC
                                Dim coefD As String = ""
                                If .Item("coefd") IsNot Nothing Then coefD = .Item("coefd").ToString
                                If coefD <> "" Then var.coefD = coefD
                                Dim phi1 As String = ""
                                If .Item("phi1") IsNot Nothing Then phi1 = .Item("phi1").ToString
                                If phi1 <> "" Then var.phi1 = phi1

                                APLData.SpecificParam = var
                            End With
                        Else
                            APLData.SpecificParam = New ITUAPI.APL.sEarthSpecificThetaStruct
                        End If
                    End If
            End Select
        End If

        'offaxis angle
        If propList(6) = ITUAPI.APL.enumParProp.APC_Required Then
            ' Set only when required; lstGain overwrites Phi on every sample regardless.
            APLData.Phi = offaxisAngle
        End If

        'half-beamwidth
        If propList(7) = ITUAPI.APL.enumParProp.APC_Required Then
            If Me.sngBeamWidth.HasValue Then
                APLData.Phi0 = Me.sngBeamWidth
            Else
                Throw New Antenna_EarthStationException("No beamwidth value")
            End If
        End If

        Return APLData

    End Function

    ''' <summary>
    ''' Returns the ITU APL name, given a specific internal code
    ''' </summary>
    ''' <param name="code">The ITU internal code</param>
    Private Function LookupAPLName(ByVal code As Integer?) As String
        ' Resolves intCode to the APL pattern name through the database's apl_name column, and
        ' each missing piece throws Antenna_EarthStationException with its own message. A row
        ' without the apl_name key surfaces the dictionary's KeyNotFoundException instead, while a
        ' key holding Nothing gives the no-name message.
        If Main.ITU_REFDB_ANT_TYPE Is Nothing Then
            Throw New Antenna_EarthStationException("ITU Space Reference Database not linked correctly.")
        Else
            If code.HasValue Then
                Dim antType As Dictionary(Of String, Object) = Main.ITU_REFDB_ANT_TYPE.LookupFromKey(Of Integer?)("pattern_id", code)
                If antType Is Nothing OrElse antType.Count = 0 Then
                    Throw New Antenna_EarthStationException("No reference antenna found. Please ensure your Space Reference Database is up to date.")
                Else
                    Dim retVal As Object = antType.Item("apl_name")
                    If retVal Is Nothing Then
                        Throw New Antenna_EarthStationException("No APL name associated with code.")
                    Else
                        Return retVal.ToString
                    End If
                End If
            Else
                Throw New Antenna_EarthStationException("No code specified.")
            End If
        End If
    End Function

    Public Function GainMax() As Single? Implements interfaceEarthStationAntenna.GainMax
        ' Returns the stored value as given, without consulting the pattern, so it may be Nothing.
        Return Me.sngGainMax
    End Function

    Public Function Gain(offaxisAngle As Single) As Single? Implements interfaceEarthStationAntenna.Gain
        Dim ret As Single?
        ' Boresight short-circuits to sngGainMax without calling APL, so angle 0 works even when
        ' the ITU components are absent and returns Nothing if no maximum is set.
        If offaxisAngle = 0 Then
            Return Me.sngGainMax
        Else
            'Initialize the data
            Dim gainData As Object

            If Main.ITU_REFDB_ANT_TYPE Is Nothing Then
                Throw New Antenna_EarthStationException("ITU Space Reference Database not linked correctly.")
            Else
                'find the apl code
                If Me.intCode Is Nothing Then
                    Throw New Antenna_EarthStationException("No ITU Pattern Code specified")
                Else
                    ' Repeats the name lookup inline with a ContainsKey check, so a row without
                    ' apl_name throws "Pattern ID not found" rather than a dictionary error.
                    Dim antType As Dictionary(Of String, Object) = Main.ITU_REFDB_ANT_TYPE.LookupFromKey(Of Integer?)("pattern_id", Me.intCode)
                    If antType Is Nothing OrElse Not antType.ContainsKey("apl_name") Then
                        Throw New Antenna_EarthStationException("Pattern ID not found")
                    Else
                        gainData = antType.Item("apl_name")
                    End If
                End If
            End If

            'has the data initialized? 
            If gainData Is Nothing Then
                Throw New Antenna_EarthStationException("Unable to retrieve pattern from APL")
            Else
                Dim gainName As String = gainData.ToString

                'save some time for efficiency
                Dim APLData As ITUAPI.APL.sInputData = InitializeAPLData(gainName, offaxisAngle)

                ' The input record is rebuilt and the reference database queried again for each
                ' angle. blnCoPolar chooses the co-polar or cross-polar curve, and the library's
                ' Double? result narrows to Single?, with Nothing passed through.
                If Me.blnCoPolar Then
                    Dim value As Double? = Main.ITU_APL.EarthPatternGain_CO(APLData, gainName, Nothing)

                    If value Is Nothing Then
                        ret = Nothing
                    Else
                        ret = CType(value, Single)
                    End If
                Else
                    Dim value As Double? = Main.ITU_APL.EarthPatternGain_X(APLData, gainName, Nothing)
                    If value Is Nothing Then
                        ret = Nothing
                    Else
                        ret = CType(value, Single)
                    End If
                End If
            End If
        End If
        Return ret

    End Function

    ''' <summary>
    ''' Uses the same log-spaced sampling as Custom.lstGain. The pattern name and input record are
    ''' resolved once, and only Phi changes per sample, which avoids the per-call lookups Gain
    ''' performs. The 0-degree point uses sngGainMax and is skipped when it is unset. If neither
    ''' that nor any sample yields a value, the result is Nothing rather than an empty list.
    ''' </summary>
    Public Function lstGain(objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As Threading.CancellationToken, Optional min As Single = 0.01, Optional max As Single = 180, Optional resolution As Integer = 100) As List(Of OffAxisGain) Implements interfaceEarthStationAntenna.lstGain
        Dim ret As New List(Of OffAxisGain)

        'check for ITUAPI class
        If Main.ITU_REFDB_ANT_TYPE Is Nothing Then
            Throw New Antenna_EarthStationException("ITU Space Reference Database not linked correctly.")
        Else
            'find the apl code
            If Me.intCode Is Nothing Then
                Throw New Antenna_EarthStationException("No ITU Pattern Code specified")
            Else

                'rather than have getGain find this each time, find it once here and 
                '  send it as a part of the function
                Dim gainName As String = Me.LookupAPLName(Me.intCode)

                'save some time for efficiency
                Dim APLData As ITUAPI.APL.sInputData = InitializeAPLData(gainName, 0)
                If Me.sngGainMax.HasValue Then
                    ret.Add(New OffAxisGain(0, Me.sngGainMax.Value))
                End If

                Dim value As Double?

                Dim start As Double = Log10(min) 'starts at min
                Dim [stop] As Double = Log10(max) 'stops at max
                Dim progInterval As Integer = Math.Max(1, CInt(resolution / 100))
                For x As Double = start To [stop] Step ([stop] - start) / (resolution)
                    If objProgress IsNot Nothing Then
                        Dim stepIndex As Integer = CInt((x - start) * resolution / ([stop] - start))
                        If stepIndex Mod progInterval = 0 Then
                            objProgress.Report(New Coordination.ProgressEventArgs(CInt(stepIndex * 100 / resolution), ""))
                        End If
                    End If
                    Dim cur As Single = 10 ^ x
                    ' Phi is overwritten each time, even for patterns that do not mark it
                    ' required; the other fields were fixed by InitializeAPLData with angle 0.
                    APLData.Phi = cur
                    If Me.blnCoPolar Then
                        value = Main.ITU_APL.EarthPatternGain_CO(APLData, gainName, Nothing)
                    Else
                        value = Main.ITU_APL.EarthPatternGain_X(APLData, gainName, Nothing)
                    End If

                    If value IsNot Nothing Then
                        ret.Add(New OffAxisGain(cur, CType(value, Single)))
                    End If
                    ct.ThrowIfCancellationRequested()
                Next

                'add last value
                APLData.Phi = max
                ' Evaluates exactly at max after the loop, which may repeat a point the loop
                ' already reached.
                If Me.blnCoPolar Then
                    value = Main.ITU_APL.EarthPatternGain_CO(APLData, gainName, Nothing)
                Else
                    value = Main.ITU_APL.EarthPatternGain_X(APLData, gainName, Nothing)
                End If

                If value IsNot Nothing Then
                    ret.Add(New OffAxisGain(max, CType(value, Single)))
                End If

                If ret.Count > 0 Then
                    Return ret
                End If
            End If
        End If
        Return Nothing
    End Function

    Public Function Clone() As interfaceEarthStationAntenna Implements interfaceEarthStationAntenna.Clone
        ' Copies the six public parameters; the NonSerialized Test cache is not copied, so the
        ' clone re-runs its checks.
        Dim retVal As New APL
        With retVal
            .blnCoPolar = Me.blnCoPolar
            .intCode = Me.intCode
            .sngGainMax = Me.sngGainMax
            .sngBeamWidth = Me.sngBeamWidth
            .sngEfficiency = Me.sngEfficiency
            .sngDiameter = Me.sngDiameter
        End With
        Return retVal
    End Function

#End Region


#Region "Non - Inherited"
    Public Function Test() As String Implements interfaceEarthStationAntenna.Test
        ' Checks run once and in order, reporting the first problem found: APL library, reference
        ' database, pattern code, then an apl_name for that code. The empty string means every
        ' check passed.
        If Me.cachedTest = False Then
            If Main.ITU_APL Is Nothing Then
                Me.strTest = "ITU APL software not installed, or not working correctly."
            ElseIf Main.ITU_REFDB_ANT_TYPE Is Nothing Then
                Me.strTest = "ITU Space Reference Database not installed, or not working correctly."
            ElseIf Me.intCode Is Nothing Then
                Me.strTest = "No ITU Pattern Code specified"
            Else
                Dim antType As Dictionary(Of String, Object) = Main.ITU_REFDB_ANT_TYPE.LookupFromKey(Of Integer?)("pattern_id", Me.intCode)
                If antType Is Nothing OrElse Not antType.ContainsKey("apl_name") OrElse antType.Item("apl_name") Is Nothing Then
                    Me.strTest = "No APL name associated with code"
                Else
                    Me.strTest = ""
                End If
            End If
            Me.cachedTest = True
        End If
        Return Me.strTest
    End Function

    Public Function ICloneAble_Clone() As Object Implements System.ICloneable.Clone
        Return Me.Clone()
    End Function

    Public Shadows Function ToString() As String Implements interfaceEarthStationAntenna.ToString
        Dim name As String = ""
        ' Prefers the APL pattern name and falls back to "Code n" when the database is absent or
        ' the lookup throws Antenna_EarthStationException; other exceptions propagate.
        If Me.intCode.HasValue Then
            If Main.ITU_REFDB_ANT_TYPE Is Nothing Then
                name = "Code " & Me.intCode.Value.ToString
            Else
                Try
                    name = Me.LookupAPLName(Me.intCode)
                Catch ex As Antenna_EarthStationException
                    name = "Code " & Me.intCode.Value.ToString
                End Try
            End If
        Else
            name = "(none)"
        End If

        name = "ITU APL Antenna: " & name
        ' E.g. a code resolving to name P with sngGainMax 40.456 gives "ITU APL Antenna: P (40.46
        ' dBi)".
        If sngGainMax.HasValue Then name &= " (" & Math.Round(sngGainMax.Value, 2).ToString & " dBi)"
        Return name
    End Function

    Public Function ToCustom() As Custom Implements interfaceEarthStationAntenna.ToCustom
        ' Freezes the pattern into a table: about 101 log-spaced samples from 0.01 to 180 degrees,
        ' a point at 180, and a 0-degree point when sngGainMax is set. It reports no progress and
        ' passes a default token that never cancels. Name stays Nothing, Data is Nothing whenever
        ' lstGain returns Nothing, and lookup errors from lstGain propagate.
        Return New Custom With {
            .Data = Me.lstGain(Nothing, Nothing, 0.01, 180, 100)
        }
    End Function

#End Region

End Class
End Namespace
