Option Explicit On
Option Infer Off
Option Strict On

Imports SourceGrid
Imports ZendaDor.Antenna


Namespace Antenna_SpaceStation
''' <summary>
''' Space station antenna built on a named ITU APL pattern. Gains come from the ITU_APL engine,
''' which uses the co-polar or cross-polar function depending on blnCoPolar. Off-axis angles are in
''' degrees.
''' </summary>
<Serializable> Public Class APL
    Implements interfaceSpaceStationAntenna

    'http://www.itu.int/ITU-R/terrestrial/docs/tg8/IRWGOC/IRWG_Meetings_2017/May_2017/ANX_11_-_Updated_ASB_IRWG_Report/Report_ASB_v14_7No_version_for_ITU-extranet.docx


    ''' <summary>
    ''' Boresight
    ''' </summary>
    ''' <remarks></remarks>
    Public boresight As New PointF(0, 0)
    ''' <summary>
    ''' In dB
    ''' </summary>
    ''' <remarks></remarks>
    Public maxGain As Single? = Nothing
    ''' <summary>
    ''' In degrees
    ''' </summary>
    ''' <remarks></remarks>
    Public beamwidth As Single = 2
    ''' <summary>
    ''' Roll-off parameter for fast roll-off
    ''' </summary>
    ''' <remarks></remarks>
    Public beamlet As Single? = Nothing
    ''' <summary>
    ''' APL/Antenna Pattern Name
    ''' </summary>
    ''' <remarks></remarks>
    Public patternName As String = "APSRR_401V01"
    ''' <summary>
    ''' Orbital Location
    ''' </summary>
    ''' <remarks></remarks>
    Public OrbitalLocation As Single = 0

    ''' <summary>
    ''' In dBi. When this and a max gain are both given, the pattern is run without GainMax, gainMax
    ''' is added afterwards, and the result is floored at this value. When either is Nothing, no
    ''' floor is applied.
    ''' </summary>
    Public customRearLobe As Single? = Nothing

    ''' <summary>
    ''' If the pattern gain should be repeated for the X component, or 0 if not
    ''' </summary>
    ''' <remarks></remarks>
    Private _blnCoPolar As Boolean = True
    ''' <summary>
    ''' True uses SpacePatternGain_CO and False uses SpacePatternGain_X, in every gain method of
    ''' this class.
    ''' </summary>
    Public Property blnCoPolar As Boolean Implements interfaceSpaceStationAntenna.blnCoPolar
        Get
            Return _blnCoPolar
        End Get
        Set(value As Boolean)
            _blnCoPolar = value
        End Set
    End Property

    ''' <summary>
    ''' Empty constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' APL Constructor based on ITU ANT-TYPE table
    ''' </summary>
    ''' <param name="sngOrbitalLocation">Orbital Location</param>
    ''' <param name="ITUCode">ITU Code to lookup in Ant-Type table</param>
    ''' <param name="_boresight">Boresight location</param>
    ''' <param name="_maxGain">Max Gain in dBi</param>
    ''' <param name="_beamwidth">Beamwidth in degrees</param>
    ''' <param name="_beamlet">beamlet value (roll-off)</param>
    ''' <remarks></remarks>
    Public Sub New(sngOrbitalLocation As Single, ITUCode As Integer, _boresight As PointF, _maxGain As Single?, _beamwidth As Single, Optional _beamlet As Single? = Nothing, Optional _blnCoPolar As Boolean = True)
        ' The lookup and its checks run before any field is set, so an unknown code throws before
        ' anything is assigned.
        If ITU_REFDB_ANT_TYPE Is Nothing Then Throw New Antenna_SpaceStationException("ITU Space Reference Database not linked correctly.")
        Dim myDataRow As Dictionary(Of String, Object) = ITU_REFDB_ANT_TYPE.LookupFromKey("pattern_id", ITUCode)
        If myDataRow Is Nothing OrElse myDataRow.ContainsKey("apl_name") = False Then Throw New Antenna_SpaceStationException("Pattern ID not found")
        Dim _patternName As String = myDataRow("apl_name").ToString

        'Otherwise, assign the parameters
        OrbitalLocation = sngOrbitalLocation
        patternName = _patternName
        maxGain = _maxGain
        boresight = _boresight
        beamwidth = _beamwidth
        beamlet = _beamlet
        blnCoPolar = _blnCoPolar
    End Sub


    ''' <summary>
    ''' APL Constructor based on table
    ''' </summary>
    ''' <param name="sngOrbitalLocation">Orbital Location</param>
    ''' <param name="_patternName">ITU APL Pattern name</param>
    ''' <param name="_boresight">Boresight location</param>
    ''' <param name="_maxGain">Max Gain in dBi</param>
    ''' <param name="_beamwidth">Beamwidth in degrees</param>
    ''' <param name="_beamlet">beamlet value (roll-off)</param>
    ''' <remarks></remarks>
    Public Sub New(sngOrbitalLocation As Single, _patternName As String, _boresight As PointF, _maxGain As Single?, _beamwidth As Single, Optional _beamlet As Single? = Nothing, Optional _blnCoPolar As Boolean = True)
        OrbitalLocation = sngOrbitalLocation
        patternName = _patternName
        maxGain = _maxGain
        boresight = _boresight
        beamwidth = _beamwidth
        beamlet = _beamlet
        blnCoPolar = _blnCoPolar
    End Sub

    ''' <summary>
    ''' By reference :  DataNeeded (ByRef blnBeamwidth As Boolean, ByRef blnBeamlet As Boolean)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DataNeeded(ByRef blnBeamwidth As Boolean, ByRef blnBeamlet As Boolean)
        ' The indices must match InitializeAPLData: 0 is GainMax, 1 is Beamlet, 6 is Phi and 7 is
        ' Phi0 (beamwidth).
        Dim params As List(Of ITUAPI.APL.enumParProp) = ITU_APL.GetParamProperties(patternName, Nothing)
        blnBeamlet = params(1) = ITUAPI.APL.enumParProp.APC_Required
        blnBeamwidth = params(7) = ITUAPI.APL.enumParProp.APC_Required
    End Sub

    ''' <summary>
    ''' Gain from Off Axis Angle
    ''' </summary>
    ''' <param name="gainMax">Maximum gain in dBi (nullable)</param>
    ''' <param name="offAxisAngle">Off axis angle in degrees</param>
    ''' <returns>Gain in dBi</returns>
    ''' <remarks></remarks>
    Public Function Gain(gainMax As Single?, offAxisAngle As Single) As Single?
        'Second case slightly different since custom rear lobe was used for the ITU tool. This means I need to change it a little bit
        If Not gainMax Is Nothing AndAlso customRearLobe IsNot Nothing Then
            'Then calculate
            Dim myInput As ITUAPI.APL.sInputData = InitializeAPLData(offAxisAngle, patternName, Nothing, beamwidth, beamlet)
            ' Custom rear lobe branch: GainMax is withheld from the pattern, so g is taken as
            ' relative gain and gainMax is added to it. A pattern that marks GainMax as required
            ' throws here.
            Dim g As Double?
            If blnCoPolar = True Then
                g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
            Else
                g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
            End If

            ' Example: g = -35, gainMax = 40 and customRearLobe = 0 gives Max(5, 0) = 5 dBi. g =
            ' -45 gives 0.
            If g IsNot Nothing Then Return Math.Max(CSng(g.Value) + gainMax.Value, customRearLobe.Value)
            Return Nothing
        Else
            'Then calculate
            Dim myInput As ITUAPI.APL.sInputData = InitializeAPLData(offAxisAngle, patternName, gainMax, beamwidth, beamlet)
            ' Without a rear lobe, or without gainMax, the pattern gets gainMax directly and its
            ' result is returned unchanged. customRearLobe is ignored here even if it is set.
            Dim g As Double?
            If blnCoPolar = True Then
                g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
            Else
                g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
            End If
            If g IsNot Nothing Then Return CSng(g.Value)
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' List of Gain as a function of off axis angle
    ''' </summary>
    ''' <param name="gainMax">Max gain, in dBi (nullable)</param>
    ''' <param name="min">Off-axis angle to be evaluated</param>
    ''' <param name="max">Off-axis angle to be evaluated</param>
    ''' <param name="resolution">Number of points to evaluate (>2)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lstGain(Optional gainMax As Single? = Nothing, Optional min As Single = 0.01, Optional max As Single = 180, Optional resolution As Integer = 100) As List(Of Antenna_EarthStation.OffAxisGain)
        Dim lstTemp As New List(Of Antenna_EarthStation.OffAxisGain)

        'Slightly different in presence of custom rear lobe (which leads to possible multiplications of the result by a linear one)
        If Not gainMax Is Nothing AndAlso customRearLobe IsNot Nothing Then

            ' Phi starts at 0 and is overwritten for each sample below. The same relative-gain and
            ' floor rules as Gain apply.
            Dim myInput As ITUAPI.APL.sInputData = InitializeAPLData(0, patternName, Nothing, beamwidth, beamlet)
            Dim g As Double?
            ' Samples are spaced evenly in log10 of the angle, which puts more points near
            ' boresight. With the defaults 0.01 to 180 and resolution 100, the log runs from -2 to
            ' about 2.2553 in steps of about 0.04255. min and max must be positive.
            Dim minLog As Double = Math.Log10(CDbl(min))
            Dim maxLog As Double = Math.Log10(CDbl(max))

            For t As Double = minLog To maxLog Step (maxLog - minLog) / resolution
                Dim x As Single = CSng(10 ^ t) : myInput.Phi = x
                If blnCoPolar = True Then
                    g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
                Else
                    g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
                End If
                If g IsNot Nothing Then lstTemp.Add(New Antenna_EarthStation.OffAxisGain(x, Math.Max(CSng(g.Value) + gainMax.Value, customRearLobe.Value)))
            Next

            'For the maximum
            myInput.Phi = max
            ' max is evaluated separately, so the last sample lands exactly on max even when the
            ' accumulated floating-point steps stop short of maxLog. Because of this, max can
            ' appear twice.
            If blnCoPolar = True Then
                g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
            Else
                g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
            End If
            If g IsNot Nothing Then lstTemp.Add(New Antenna_EarthStation.OffAxisGain(max, Math.Max(CSng(g.Value) + gainMax.Value, customRearLobe.Value)))

        Else

            Dim myInput As ITUAPI.APL.sInputData = InitializeAPLData(0, patternName, gainMax, beamwidth, beamlet)
            Dim g As Double?

            Dim minLog As Double = Math.Log10(CDbl(min))
            Dim maxLog As Double = Math.Log10(CDbl(max))

            For t As Double = minLog To maxLog Step (maxLog - minLog) / resolution
                Dim x As Single = CSng(10 ^ t) : myInput.Phi = x
                If blnCoPolar = True Then
                    g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
                Else
                    g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
                End If
                If g IsNot Nothing Then lstTemp.Add(New Antenna_EarthStation.OffAxisGain(x, CSng(g.Value)))
            Next

            'For the maximum
            myInput.Phi = max
            If blnCoPolar = True Then
                g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
            Else
                g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
            End If
            If g IsNot Nothing Then lstTemp.Add(New Antenna_EarthStation.OffAxisGain(max, CSng(g.Value)))

        End If

        ' Angles where the pattern returned Nothing are dropped rather than stored. If every
        ' sample was dropped, the result is Nothing, not an empty list.
        If lstTemp.Count > 0 Then
            Return lstTemp
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Off-axis angle for a given gain, using the reverse lookup capability of the Custom class
    ''' </summary>
    ''' <param name="curGain"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OffAxisFromGain(curGain As Single) As Double?
        ' An exact match with maxGain returns 0. Any other gain is inverted by sampling
        ' lstGain(maxGain) over its default 0.01 to 180 degree range into a Custom pattern and
        ' looking it up there.
        Select Case curGain
            Case maxGain 'Means we are inside the main lobe / Edge of the main lobe, so the answer is always zero
                Return 0
            Case Else
                'Otherwise, we use the custom pattern object to generate reverse lookup data
                Dim myCustom As New Antenna_EarthStation.Custom

                'Generate enough data, again apparently to the end of the main lobe
                myCustom.Data = lstGain(maxGain)

                ' A gain that the sampled curve cannot resolve raises
                ' Antenna_EarthStationException, which is reported here as Nothing.
                Try
                    Return myCustom.OffAxisFromGain(curGain)
                Catch ex As Antenna_EarthStation.Antenna_EarthStationException
                    Return Nothing
                End Try
        End Select
    End Function

    ''' <summary>
    ''' Two APL objects are equal only when all stored parameters match, including orbital position
    ''' and custom rear lobe. Nullable fields compare equal when both are Nothing.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is APL Then
            Dim curObj As APL = DirectCast(obj, APL)
            If blnCoPolar <> curObj.blnCoPolar Then
                Return False
            ElseIf boresight.Equals(curObj.boresight) = False Then
                Return False
            ElseIf maxGain.Equals(curObj.maxGain) = False Then
                Return False
            ElseIf beamwidth.Equals(curObj.beamwidth) = False Then
                Return False
            ElseIf beamlet.Equals(curObj.beamlet) = False Then
                Return False
            ElseIf patternName.Equals(curObj.patternName) = False Then
                Return False
            ElseIf OrbitalPosition().Equals(curObj.OrbitalPosition) = False Then
                Return False
            ElseIf customRearLobe.Equals(curObj.customRearLobe) = False Then
                Return False
            Else
                Return True
            End If
        Else
            Return MyBase.Equals(obj)
        End If
    End Function

    ''' <summary>
    ''' Pattern name as a function of its Code.
    ''' </summary>
    ''' <param name="intCode">Pattern Code</param>
    ''' <returns>String with name of APL Pattern</returns>
    ''' <remarks></remarks>
    Public Shared Function PatternNameFromCode(intCode As Integer) As String
        ' Same lookup as the ITU code constructor. It throws if the reference table is not linked,
        ' or if the code has no apl_name.
        If ITU_REFDB_ANT_TYPE Is Nothing Then Throw New Antenna_SpaceStationException("ITU Space Reference Database not linked correctly.")
        Dim myDataRow As Dictionary(Of String, Object) = ITU_REFDB_ANT_TYPE.LookupFromKey("pattern_id", intCode)
        If myDataRow Is Nothing OrElse myDataRow.ContainsKey("apl_name") = False Then Throw New Antenna_SpaceStationException("Pattern ID not found")
        Return myDataRow("apl_name").ToString
    End Function

#Region "Private functions"

    ''' <summary>
    ''' Generate default data for the APL given the required parameters
    ''' </summary>
    ''' <param name="patternName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InitializeAPLData(offAxisAngle As Single, patternName As String, gainMax As Single?, beamwidth As Single?, beamlet As Single?) As ITUAPI.APL.sInputData
        ' Builds the input record from the pattern's parameter properties. A parameter marked
        ' required but given Nothing throws. Parameters the pattern does not require are left at
        ' their defaults.
        Dim params As List(Of ITUAPI.APL.enumParProp) = ITU_APL.GetParamProperties(patternName, Nothing)

        'Default data
        Dim indata As New ITUAPI.APL.sInputData

        'Gain max
        If params(0) = ITUAPI.APL.enumParProp.APC_Required Then
            If Not gainMax Is Nothing Then
                indata.GainMax = gainMax
            Else
                Throw New Antenna_SpaceStationException("Gain Max has no value, but it is required.")
            End If
        ElseIf params(0) = ITUAPI.APL.enumParProp.APC_Optional Then
            If Not gainMax Is Nothing Then
                indata.GainMax = gainMax
            Else
                ' An optional GainMax may be left as Nothing for the pattern to handle.
                indata.GainMax = Nothing
            End If
        End If

        'Beamlet
        If params(1) = ITUAPI.APL.enumParProp.APC_Required Then
            If Not beamlet Is Nothing Then
                indata.Beamlet = beamlet
            Else
                Throw New Antenna_SpaceStationException("Beamlet has no value, but it is required.")
            End If
        End If

        'Angle with respect to beam direction
        If params(6) = ITUAPI.APL.enumParProp.APC_Required Then
            ' Phi is only set here when the pattern requires it. Callers that sample many angles
            ' overwrite Phi directly on the returned record.
            indata.Phi = offAxisAngle
        End If

        'Beamwidth
        If params(7) = ITUAPI.APL.enumParProp.APC_Required Then
            If Not beamwidth Is Nothing Then
                indata.Phi0 = beamwidth
            Else
                Throw New Antenna_SpaceStationException("No beamwidth value")
            End If
        End If

        Return indata
    End Function

#End Region

#Region "Interface"

    ''' <summary>
    ''' Clone
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.Clone
        ' Always returns a new object built through the name constructor, so the ITU table is not
        ' consulted again.
        Dim aplCopy As New APL(OrbitalLocation, patternName, boresight, maxGain, beamwidth, beamlet, blnCoPolar)
        aplCopy.customRearLobe = customRearLobe
        Return aplCopy
    End Function

    ''' <summary>
    ''' Gain to a given location, taking into account which gain should be used if different gains exist
    ''' </summary>
    ''' <param name="gainMax"></param>
    ''' <param name="location"></param>
    ''' <param name="typ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Gain(gainMax As Single?, location As PointF, typ As typGain) As Single? Implements interfaceSpaceStationAntenna.Gain
        Dim sngGain As Single?
        ' Boresight and location are converted from degrees to radians before the off-axis angle
        ' is computed, relative to the satellite's orbital longitude.
        Dim hod As New Hodocentric(DegToRad(OrbitalLocation))
        Dim bs As PointF = PtDegToRad(boresight)
        Dim lc As PointF = PtDegToRad(location)
        Dim blnLcVisible, blnBsVisible As Boolean
        Dim rslt As Double? = hod.OffAxisAngle(bs, lc, blnBsVisible, blnLcVisible)

        'Check boresights are visible
        If blnBsVisible = True Then
            ' A boresight that is not visible throws. A location whose angle has no value gives
            ' Nothing.
            If rslt.HasValue = True Then
                sngGain = Gain(gainMax, CSng(rslt.Value))
            End If
        Else
            Throw New Antenna_SpaceStationException("Boresight not visible")
        End If

        'Get result
        Return sngGain
    End Function

    ''' <summary>
    ''' Generate gain pattern table
    ''' </summary>
    ''' <param name="gainMax">Max Gain</param>
    ''' <param name="points">List of points to be calculated</param>
    ''' <param name="typ">Out of use at the moment</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lstGain(gainMax As Single?, points As List(Of PointF), typ As typGain) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        Return lstGain(gainMax, points, typ, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Generate gain pattern table
    ''' </summary>
    ''' <param name="gainMax">Max Gain</param>
    ''' <param name="points">List of points to be calculated</param>
    ''' <param name="typ">Out of use at the moment</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lstGain(gainMax As Single?, points As List(Of PointF), typ As typGain, objProgress As IProgress(Of Coordination.ProgressEventArgs), ct As System.Threading.CancellationToken) As List(Of Single?) Implements interfaceSpaceStationAntenna.lstGain
        ' Returns one entry per input point, in the same order. Points that cannot be seen, or
        ' that have no pattern result, hold Nothing, so indices stay aligned with points.
        Dim lngBoresight As Single = DegToRad(OrbitalLocation)
        Dim HodBoresight As New Hodocentric(lngBoresight)
        Dim ptBoresight As PointF = PtDegToRad(boresight)
        Dim blnBsVisible As Boolean
        Dim posBoresight As PointF = HodBoresight.Project(ptBoresight, blnBsVisible) 'Location of the boresight
        Dim lstGains As New List(Of Single?) 'List of gains

        If blnBsVisible = True Then
            'Slightly different in presence of custom rear lobe (which leads to possible multiplications of the result by a linear one)
            If Not gainMax Is Nothing AndAlso customRearLobe IsNot Nothing Then
                ' Same relative-gain and rear-lobe floor rule as Gain.
                Dim myInput As ITUAPI.APL.sInputData = InitializeAPLData(0, patternName, Nothing, beamwidth, beamlet)

                Dim tot As Integer = points.Count

                ' Progress is reported before each point as 100*i/tot, so the last report is below
                ' 100. Empty input skips the loop and returns an empty list.
                For i As Integer = 0 To points.Count - 1
                    'Report progress
                    If Not objProgress Is Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(CInt(100 * i / tot), ""))

                    'Physical location
                    Dim blnVisible As Boolean 'Find out if the line of sight is visible
                    Dim posLc As PointF = HodBoresight.Project(points(i), blnVisible)

                    If blnVisible = True Then
                        Dim d As Single = CSng(HodBoresight.OffAxisAngle(posBoresight, posLc))
                        myInput.Phi = d

                        Dim g As Double?
                        If blnCoPolar = True Then
                            g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
                        Else
                            g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
                        End If

                        'Load the new value
                        If Not g Is Nothing Then
                            ' The result is floored at customRearLobe after gainMax is added.
                            lstGains.Add(Math.Max(CSng(g.Value) + gainMax.Value, customRearLobe.Value))
                        Else
                            lstGains.Add(Nothing)
                        End If
                    Else
                        'Or set up the Gain to be null if the point is not visible from the boresight
                        lstGains.Add(Nothing)
                    End If

                    ' Cancellation is checked after each point. It throws
                    ' OperationCanceledException, and the partial list is discarded.
                    ct.ThrowIfCancellationRequested()
                Next
            Else
                ' No rear lobe floor is applied: gainMax goes to the pattern and its result is
                ' stored as is.
                Dim myInput As ITUAPI.APL.sInputData = InitializeAPLData(0, patternName, gainMax, beamwidth, beamlet)

                Dim tot As Integer = points.Count

                For i As Integer = 0 To points.Count - 1
                    'Report progress
                    If Not objProgress Is Nothing Then objProgress.Report(New Coordination.ProgressEventArgs(CInt(100 * i / tot), ""))

                    'Physical location
                    Dim blnVisible As Boolean 'Find out if the line of sight is visible
                    Dim posLc As PointF = HodBoresight.Project(points(i), blnVisible)

                    If blnVisible = True Then
                        Dim d As Single = CSng(HodBoresight.OffAxisAngle(posBoresight, posLc))
                        myInput.Phi = d

                        Dim g As Double?
                        If blnCoPolar = True Then
                            g = ITU_APL.SpacePatternGain_CO(myInput, patternName, Nothing)
                        Else
                            g = ITU_APL.SpacePatternGain_X(myInput, patternName, Nothing)
                        End If

                        'Load the new value
                        If Not g Is Nothing Then
                            lstGains.Add(CSng(g.Value))
                        Else
                            lstGains.Add(Nothing)
                        End If
                    Else
                        'Or set up the Gain to be null if the point is not visible from the boresight
                        lstGains.Add(Nothing)
                    End If

                    ct.ThrowIfCancellationRequested()
                Next
            End If
        Else
            Throw New Antenna_SpaceStationException("Boresight not visible")
        End If
        Return lstGains
    End Function

    ''' <summary>
    ''' Change orbital location of the antenna, and all other privates storing orbital locations
    ''' </summary>
    ''' <param name="sngPos">Orbital location</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MoveOrbitalPosition(sngPos As Single) As interfaceSpaceStationAntenna Implements interfaceSpaceStationAntenna.MoveOrbitalPosition
        ' Always returns a new object, even for the same position, so callers never share state
        ' with this instance.
        If sngPos = OrbitalLocation Then Return Clone()

        'Otherwise create a new object
        Dim gsoCopy As APL = DirectCast(Clone(), APL)
        ' The boresight longitude moves by the same amount as the orbital slot, and its latitude
        ' is kept. Example: slot 10 to 20 with boresight X 15 gives a new X of 25, passed through
        ' CorrectLongitude.
        gsoCopy.OrbitalLocation = sngPos
        'And move around the boresight, if need be
        gsoCopy.boresight = New PointF(CorrectLongitude(gsoCopy.boresight.X - OrbitalLocation + sngPos), boresight.Y)

        'And store it
        Return gsoCopy
    End Function


    ''' <summary>
    ''' Returns the orbital position in degrees
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OrbitalPosition() As Single Implements interfaceSpaceStationAntenna.OrbitalPosition
        Return OrbitalLocation
    End Function

    ''' <summary>
    ''' These fields are not serialized, so after deserialization the cache is empty and Test runs
    ''' again.
    ''' </summary>
    <NonSerialized> Private strTest As String
    <NonSerialized> Private cachedTest As Boolean = False

    ''' <summary>
    ''' Generates a testing sentence that should evaluate to (I) Ready for use OR (II) the needs of the files
    ''' </summary>
    ''' <returns>Testing sentence</returns>
    Public Function Test() As String Implements interfaceSpaceStationAntenna.Test
        ' The result is computed once and then cached. Later changes to patternName or beamlet do
        ' not refresh it.
        If cachedTest = False Then
            If ITU_APL Is Nothing Then
                strTest = "ITU APL software not installed, or not working correctly."
            Else
                Dim blnBeamwidth As Boolean = False
                Dim blnBeamlet As Boolean = False
                DataNeeded(blnBeamwidth, blnBeamlet)
                ' An empty string means the pattern is ready for use. Otherwise the string names
                ' what is missing.
                If blnBeamlet = True And beamlet.HasValue = False Then
                    strTest = "Fast roll-off parameter requires value."
                Else
                    strTest = ""
                End If
            End If

            'Or return then result
            cachedTest = True
        End If

        Return strTest
    End Function

    Public Overrides Function ToString() As String Implements interfaceSpaceStationAntenna.ToString
        Return patternName
    End Function

    Public Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Convert to AGGSO format, ellipse
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToAGGSO(maxGain As Single) As AGGSO_SpaceStation.interfaceSpaceStationAGGSO Implements interfaceSpaceStationAntenna.ToAGGSO
        ' The beam is represented as a circular ellipse: major and minor are both the beamwidth,
        ' with zero orientation, rotation error and pointing error.
        Dim ell As New ITUAPI.GIMS.Elements.Ellipse
        ell.centre = boresight
        ell.beamlet = 0
        ' A beamlet that is not set is sent as 0.
        If beamlet.HasValue Then ell.beamlet = beamlet.Value
        ' The parameter maxGain, not the field of the same name, is passed to the Ellipse.
        ell.major = beamwidth
        ell.minor = beamwidth
        ell.orientation = 0
        ell.pattern_code = patternName
        ell.rotation_error = 0
        ell.pointing_error = 0

        Return New AGGSO_SpaceStation.Ellipse(OrbitalLocation, ell, maxGain, blnCoPolar)
    End Function

#End Region

End Class


End Namespace
