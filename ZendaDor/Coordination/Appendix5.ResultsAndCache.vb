' Decides whether an earth station meets gain, G/T and bandwidth thresholds for 9.7A/B checks.
' Fetches earth-station grid gains and GSO gains from a cache that is created on first use and
' keyed by object reference. Re-raises the results of the Appendix8 object clsAP8 as 9.7 or 9.21A
' events, chosen by the type of clsAP8.Tag. Also holds the event-argument and result-data classes
' those events carry. Lookups report each failure through OnErrorOccurred or OnWarningOccurred and
' then return Nothing, so callers must handle a Nothing result.
Imports ZendaDor.Coordination.PFD_DownlinkGSO

Namespace Coordination
Partial Public Class Appendix5

    ''' <summary>
    ''' Returns True only if three tests pass in this order: a band-dependent minimum beam gain, a
    ''' gain minus 10·log10(noise) of at least 44, and at least one emission with a wide enough
    ''' necessary bandwidth. Any failed test or missing value returns False.
    ''' </summary>
    Private Function Pass9_7ABThreshold(overlap As Frequencies, group As cGroupData) As Boolean
        ' Band edges are in Hz: 10.7–12.75 GHz, 17.8–18.6 GHz and 19.7–20.2 GHz. The Frequencies
        ' objects are rebuilt on every call.
        Dim band11_12 As New Frequencies(New List(Of Frequency) From {New Frequency(10700000000L, 12750000000L)}, True, 0L)
        Dim band18 As New Frequencies(New List(Of Frequency) From {New Frequency(17800000000L, 18600000000L)}, True, 0L)
        Dim band20 As New Frequencies(New List(Of Frequency) From {New Frequency(19700000000L, 20200000000L)}, True, 0L)

        ' The bands are tested in order, so an overlap touching the 11/12 GHz band uses the 64
        ' limit even if it also touches a higher band. An overlap outside all three bands fails at
        ' once.
        If group.Parent.Gain.HasValue Then
            If overlap.IsOverlap(band11_12) Then
                If group.Parent.Gain < 64 Then Return False
            ElseIf overlap.IsOverlap(band18) Then
                If group.Parent.Gain < 68 Then Return False
            ElseIf overlap.IsOverlap(band20) Then
                If group.Parent.Gain < 68 Then Return False
            Else
                Return False
            End If
        Else
            ' The missing-gain warning names the parent beam, while the missing-noise warning
            ' below names the group itself.
            OnWarningOccurred(New InterfaceDataEventArgs(group.Parent, "Specific Earth Station has no gain."))
            Return False
        End If

        If group.Noise.HasValue Then
            ' The noise value is treated as a linear temperature and converted to dB. For example,
            ' gain 65 with noise 500 gives 65 − 26.99 = 38.01, which is below 44 and fails. Gain
            ' 70 with noise 200 gives 70 − 23.01 = 46.99, which passes.
            If group.Parent.Gain.Value - 10 * Math.Log10(group.Noise.Value) < 44 Then Return False
        Else
            OnWarningOccurred(New InterfaceDataEventArgs(group, "Specific Earth Station has no noise temperature."))
            Return False
        End If

        ' The 11/12 GHz overlap test is repeated here: that band needs 250000, and the 18 and 20
        ' GHz bands need 800000. The first emission that qualifies returns True. An empty emission
        ' list returns False.
        For Each emiss In group.Emissions
            If overlap.IsOverlap(band11_12) Then
                If emiss.NecessaryBandwidth >= 250000 Then Return True
            Else
                If emiss.NecessaryBandwidth >= 800000 Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Checks saBeam's service areas, picks one by saGroup's SANumber, and returns the cached grid
    ''' for that service area and cBeam, building the grid on a miss. blnWanted is not part of the
    ''' cache key, so the first grid built for a pair is returned for later calls whatever their
    ''' blnWanted.
    ''' </summary>
    Private Function Retrieve_ESGrid(saBeam As cBeamData, saGroup As cGroupData, cBeam As cBeamData, blnWanted As Boolean) As DataCache.ESGrid
        ' Data is shared with Retrieve_AGGSO and created by whichever of them runs first.
        If Data Is Nothing Then Data = New DataCache

        Dim SA As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
        If saBeam.Diagrams Is Nothing OrElse saBeam.Diagrams.saCO Is Nothing OrElse saBeam.Diagrams.saCO.Count = 0 Then
            OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found."))
            Return Nothing
        End If

        If saGroup.SANumber.HasValue Then
            SA = saBeam.Diagrams.FindSA(saGroup.SANumber.Value, True)
            If SA Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, "No service area data found with service area number: " & saGroup.SANumber.Value & "."))
                Return Nothing
            End If
            ' Test returns an empty string when the service area is usable; any other text is
            ' reported as the error.
            Dim errMsg As String = SA.Test
            If errMsg <> "" Then
                OnErrorOccurred(New InterfaceDataEventArgs(saBeam, errMsg))
                Return Nothing
            End If
        Else
            OnWarningOccurred(New InterfaceDataEventArgs(saGroup, "No service area number found."))
            Return Nothing
        End If

        ' Find matches on reference identity, so a hit needs the same service-area object returned
        ' by FindSA and the same beam object.
        Dim cachedGrid As DataCache.ESGrid = Data.lstESGrid.Find(SA, cBeam)
        If cachedGrid Is Nothing Then
            If cBeam.Diagrams Is Nothing OrElse cBeam.Diagrams.antennaCO Is Nothing Then
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, "No beam diagrams found."))
                Return Nothing
            End If
            ' An empty message means the antenna diagrams passed the check; only then is the
            ' costly grid built.
            Dim testMsg As String = CommonRoutines.Diagrams_SpaceStation_TestAntennaCO(cBeam.Diagrams)
            If testMsg = "" Then
                Try
                    ' The grid is added to the cache only after construction succeeds, so a thrown
                    ' Antenna_SpaceStationException leaves no partial entry. Other exception
                    ' types, such as cancellation through ct, are not caught here.
                    cachedGrid = New DataCache.ESGrid(SA, cBeam, blnWanted, ct)
                    Data.lstESGrid.Add(cachedGrid)
                Catch ex As Antenna_SpaceStation.Antenna_SpaceStationException
                    OnErrorOccurred(New InterfaceDataEventArgs(cBeam, ex.Message))
                    Return Nothing
                End Try
            Else
                OnErrorOccurred(New InterfaceDataEventArgs(cBeam, testMsg))
                Return Nothing
            End If
        End If
        Return cachedGrid
    End Function

    ''' <summary>
    ''' Returns the GSO gain for beam at the angle lng from a per-beam cache entry, created on first
    ''' request. The result is Nothing when no gain pattern can be found or derived for the beam.
    ''' </summary>
    Private Function Retrieve_AGGSO(beam As cBeamData, lng As Single) As Single?
        If Data Is Nothing Then Data = New DataCache

        Dim cached As DataCache.AGGSOCachedGain = Data.lstAGGSOCached.Find(beam)
        If cached Is Nothing Then
            cached = New DataCache.AGGSOCachedGain(beam)
            Data.lstAGGSOCached.Add(cached)
        End If
        Return cached.CachedAGGSO(lng)
    End Function

    ''' <summary>
    ''' The three clsAP8 status events are passed through unchanged, so callers see Appendix8
    ''' errors, messages and warnings as coming from this class.
    ''' </summary>
    Private Sub clsAP8_ErrorOccurred(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.ErrorOccurred
        OnErrorOccurred(e)
    End Sub

    Private Sub clsAP8_MessageOccurred(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.MessageOccurred
        OnMessageOccurred(e)
    End Sub

    Private Sub clsAP8_WarningOccurred(sender As Object, e As InterfaceDataEventArgs) Handles clsAP8.WarningOccurred
        OnWarningOccurred(e)
    End Sub

    Private Sub clsAP8_PerformedCalculation_CaseI_Downlink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Downlink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Downlink Then
            Dim res As Appendix8.ResultCaseI_Downlink = CType(e.Result, Appendix8.ResultCaseI_Downlink)
            With res
                If Not .Result.blnUpperbound AndAlso Not .Result(6) Then
                    If TypeOf clsAP8.Tag Is Appendix5.Data9_7 Then
                        OnNo9_7_AP8_Downlink(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_7)))
                    ElseIf TypeOf clsAP8.Tag Is Appendix5.Data9_21 Then
                        OnNo9_21A_AP8_Downlink(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_21)))
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Uses the same filter and Tag routing as the downlink handler, for uplink results.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseI_Uplink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Uplink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Uplink Then
            Dim res As Appendix8.ResultCaseI_Uplink = CType(e.Result, Appendix8.ResultCaseI_Uplink)
            With res
                If Not .Result.blnUpperbound AndAlso Not .Result(6) Then
                    If TypeOf clsAP8.Tag Is Appendix5.Data9_7 Then
                        OnNo9_7_AP8_Uplink(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_7)))
                    ElseIf TypeOf clsAP8.Tag Is Appendix5.Data9_21 Then
                        OnNo9_21A_AP8_Uplink(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_21)))
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Overall results are filtered on element 6 of Pass, with no upper-bound test, and then routed
    ''' by the type of Tag.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseI_Overall(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseI_Overall
        If TypeOf e.Result Is Appendix8.ResultOverall_CaseI Then
            Dim res As Appendix8.ResultOverall_CaseI = CType(e.Result, Appendix8.ResultOverall_CaseI)
            If Not res.Pass(6) Then
                If TypeOf clsAP8.Tag Is Appendix5.Data9_7 Then
                    OnNo9_7_AP8_CaseI_Overall(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_7)))
                ElseIf TypeOf clsAP8.Tag Is Appendix5.Data9_21 Then
                    OnNo9_21A_AP8_CaseI_Overall(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_21)))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Case II results have no upper-bound flag check; only element 6 of Result decides whether
    ''' they are forwarded.
    ''' </summary>
    Private Sub clsAP8_PerformedCalculation_CaseII(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseII
        If TypeOf e.Result Is Appendix8.ResultCaseII Then
            Dim res As Appendix8.ResultCaseII = CType(e.Result, Appendix8.ResultCaseII)
            If Not res.Result(6) Then
                If TypeOf clsAP8.Tag Is Appendix5.Data9_7 Then
                    OnNo9_7_AP8_CaseII(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_7)))
                ElseIf TypeOf clsAP8.Tag Is Appendix5.Data9_21 Then
                    OnNo9_21A_AP8_CaseII(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_21)))
                End If
            End If
        End If
    End Sub

    Private Sub clsAP8_PerformedCalculation_CaseII_Overall(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedCalculation_CaseII_Overall
        If TypeOf e.Result Is Appendix8.ResultOverall_CaseII Then
            Dim res As Appendix8.ResultOverall_CaseII = CType(e.Result, Appendix8.ResultOverall_CaseII)
            If Not res.Pass(6) Then
                If TypeOf clsAP8.Tag Is Appendix5.Data9_7 Then
                    OnNo9_7_AP8_CaseII_Overall(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_7)))
                ElseIf TypeOf clsAP8.Tag Is Appendix5.Data9_21 Then
                    OnNo9_21A_AP8_CaseII_Overall(New AP8ResultEventArgs(res, CType(clsAP8.Tag, Data9_21)))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets blnSkip on the shared event args, so the raising Appendix8 object can read the flag
    ''' after the handler returns. The flag is set only when element 6 is True, the same condition
    ''' that stops the calculation handlers from forwarding.
    ''' </summary>
    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Downlink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Downlink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Downlink AndAlso CType(e.Result, Appendix8.ResultCaseI_Downlink).Result(6) Then
            e.blnSkip = True
        End If
    End Sub

    Private Sub clsAP8_PerformedUpperBoundCheck_CaseI_Uplink(sender As Object, e As Appendix8.ResultEventArgs) Handles clsAP8.PerformedUpperBoundCheck_CaseI_Uplink
        If TypeOf e.Result Is Appendix8.ResultCaseI_Uplink AndAlso CType(e.Result, Appendix8.ResultCaseI_Uplink).Result(6) Then
            e.blnSkip = True
        End If
    End Sub

    ''' <summary>
    ''' Pairs an Appendix8 result with the 9.7 or 9.21 data object taken from clsAP8.Tag when the
    ''' event was raised.
    ''' </summary>
    <Serializable()>
    Public Class AP8ResultEventArgs
        Inherits System.EventArgs
        Public Property Result As Appendix8.ResultOutput
        Public Property Data As Appendix5.DataResult
        Public Sub New(_result As Appendix8.ResultOutput, _data As Appendix5.DataResult)
            Result = _result
            Data = _data
        End Sub
    End Class

    <Serializable()>
    Public Class GroupResultEventArgs
        Inherits System.EventArgs
        Public Property vGroup As cGroupData
        Public Property iGroup As cGroupData
        Public Property Data As Appendix5.DataResult
        Public Sub New(_vGroup As cGroupData, _iGroup As cGroupData, _data As DataResult)
            vGroup = _vGroup
            iGroup = _iGroup
            Data = _data
        End Sub
    End Class

    ''' <summary>
    ''' Carries the interfering service classes and the frequencies next to the two groups, instead
    ''' of a DataResult.
    ''' </summary>
    <Serializable()>
    Public Class GroupExResultEventArgs
        Inherits System.EventArgs
        Public Property vGroup As cGroupData
        Public Property iGroup As cGroupData
        Public Property iServiceClasses As List(Of FilingData.ServiceClassData.typClass)
        Public Property freq As Frequencies
        Public Sub New(_vGroup As cGroupData, _iGroup As cGroupData, _iServiceClasses As List(Of FilingData.ServiceClassData.typClass), _freq As Frequencies)
            vGroup = _vGroup
            iGroup = _iGroup
            iServiceClasses = _iServiceClasses
            freq = _freq
        End Sub
    End Class

    <Serializable()>
    Public Class Group2ResultEventArgs
        Inherits System.EventArgs
        Public Property vGroup As cGroupData
        Public Property iGroup As cGroupData
        Public Property freq As Frequencies
        Public Sub New(_vGroup As cGroupData, _iGroup As cGroupData, _freq As Frequencies)
            vGroup = _vGroup
            iGroup = _iGroup
            freq = _freq
        End Sub
    End Class

    <Serializable()>
    Public Class Res554ResultEventArgs
        Inherits System.EventArgs
        Public Property vGroup As cGroupData
        Public Property iGroup As cGroupData
        Public Property Data As Data9_7
        Public Property DataRes554 As Res554Data
        Public Sub New(_vGroup As cGroupData, _iGroup As cGroupData, _data As Data9_7, _dataRes554 As Res554Data)
            vGroup = _vGroup
            iGroup = _iGroup
            Data = _data
            DataRes554 = _dataRes554
        End Sub
    End Class

    ''' <summary>
    ''' iServiceClasses starts as an empty list only with the parameterless constructor. The other
    ''' constructor replaces it with whatever list is passed, which may be Nothing. vServiceClasses
    ''' starts as Nothing.
    ''' </summary>
    <Serializable()>
    Public Class Data9_7
        Implements Appendix5.DataResult
        Public strCase As String
        Public blnOptional As Boolean
        Public Property freq As Frequencies Implements Appendix5.DataResult.freq
        Public Property blnType As Appendix5.typInterference = Appendix5.typInterference.typNone Implements Appendix5.DataResult.blnType
        Public vServiceClasses As List(Of FilingData.ServiceClassData.typClass)
        Public iServiceClasses As New List(Of FilingData.ServiceClassData.typClass)

        Public Sub New()
        End Sub

        Public Sub New(_strCase As String, _blnOptional As Boolean, _freq As Frequencies, _vsrvClass As List(Of FilingData.ServiceClassData.typClass), _isrvClass As List(Of FilingData.ServiceClassData.typClass))
            strCase = _strCase
            blnOptional = _blnOptional
            freq = _freq
            vServiceClasses = _vsrvClass
            iServiceClasses = _isrvClass
        End Sub

    End Class

    ''' <summary>
    ''' Unlike Data9_7, iServiceClasses here starts as Nothing in both constructors.
    ''' </summary>
    <Serializable()>
    Public Class Data9_21
        Implements Appendix5.DataResult
        Public Property freq As Frequencies Implements Appendix5.DataResult.freq
        Public Property blnType As Appendix5.typInterference = Appendix5.typInterference.typNone Implements Appendix5.DataResult.blnType
        Public iServiceClasses As List(Of FilingData.ServiceClassData.typClass)

        Public Sub New()
        End Sub
        Public Sub New(_freq As Frequencies)
            freq = _freq
        End Sub

    End Class

    <Serializable()>
    Public Class Res554Data
        Public vGroup As cGroupData
        Public iEmiss As cEmissionData
        Public vESLocation As PointF?
        Public Result As Result
        Public Limit As PFD_Downlink_Limits.interfaceLimit

        Public Sub New()
        End Sub
        Public Sub New(_vGroup As cGroupData, _vESLocation As PointF?, _iEmiss As cEmissionData, _result As Result, _limit As PFD_Downlink_Limits.interfaceLimit)
            vGroup = _vGroup
            vESLocation = _vESLocation
            iEmiss = _iEmiss
            Result = _result
            Limit = _limit
        End Sub

        ''' <summary>
        ''' Clones the wanted group and the interfering emission, then rebuilds each parent chain
        ''' from cloned objects: group to beam to notice, and emission to group to beam to notice.
        ''' The copy therefore points at none of the original parent objects. vGroup, iEmiss,
        ''' Result, Limit and every parent level must be non-null, or a NullReferenceException is
        ''' thrown.
        ''' </summary>
        Public Function Clone() As Res554Data
            Dim clone554 As New Res554Data
            clone554.vGroup = vGroup.Clone
            Dim vBeam = vGroup.Parent.Clone
            Dim vNotice = vGroup.Parent.Parent.Clone
            clone554.vGroup.Parent = vBeam
            vBeam.Parent = vNotice

            clone554.iEmiss = iEmiss.Clone
            Dim iGroup = iEmiss.Parent.Clone
            Dim iBeam = iEmiss.Parent.Parent.Clone
            Dim iNotice = iEmiss.Parent.Parent.Parent.Clone
            clone554.iEmiss.Parent = iGroup
            iGroup.Parent = iBeam
            iBeam.Parent = iNotice

            ' vESLocation is a nullable value type, so plain assignment copies it.
            clone554.vESLocation = vESLocation
            clone554.Result = Result.Clone

            clone554.Limit = Limit.Clone

            Return clone554
        End Function
    End Class

    <Serializable()>
    Public Class DataCache

        ''' <summary>
        ''' The two caches are independent. Clear empties both, so later lookups rebuild grids and
        ''' gains from current beam data.
        ''' </summary>
        Public lstESGrid As New ESGridList
        Public lstAGGSOCached As New AGGSOCachedGainList

        Public Sub Clear()
            lstESGrid.Clear()
            lstAGGSOCached.Clear()
        End Sub

        <Serializable()>
        Public Class ESGridList
            Inherits List(Of ESGrid)
            ''' <summary>
            ''' Uses reference comparison on both keys. Equal but separate objects do not match, and
            ''' the first matching entry is returned.
            ''' </summary>
            Public Function Find(SA As ServiceArea_SpaceStation.interfaceSpaceStationSA, cBeam As cBeamData) As ESGrid
                For Each item As ESGrid In Me
                    If item.cBeam Is cBeam AndAlso item.SA Is SA Then
                        Return item
                    End If
                Next
                Return Nothing
            End Function
        End Class

        <Serializable()>
        Public Class ESGrid
            Public cBeam As cBeamData
            Public SA As ServiceArea_SpaceStation.interfaceSpaceStationSA
            Public grid As New List(Of PointF)
            Public gain As New List(Of Single)
            ''' <summary>
            ''' Samples the service area at the GridResolution option, computes the wanted or
            ''' interferer gain of cBeam at each point, and keeps only the points that have a gain.
            ''' The kept points are stored in grid and gain at matching indexes, sorted from highest
            ''' to lowest gain.
            ''' </summary>
            Public Sub New(_SA As ServiceArea_SpaceStation.interfaceSpaceStationSA, _cBeam As cBeamData, blnWanted As Boolean, ct As System.Threading.CancellationToken)
                cBeam = _cBeam
                SA = _SA
                Dim esgridPoint = SA.Grid(Options.Options.GridResolution, Nothing, True, ct)
                Dim gain_dB As List(Of Single?)
                If blnWanted Then
                    gain_dB = _cBeam.Diagrams.antennaCO.lstGain(Nothing, esgridPoint, Antenna_SpaceStation.typGain.Wanted, Nothing, ct)
                Else
                    gain_dB = _cBeam.Diagrams.antennaCO.lstGain(Nothing, esgridPoint, Antenna_SpaceStation.typGain.Interferer, Nothing, ct)
                End If
                ' If Grid returns Nothing, both lists stay empty and the sort below works on empty
                ' arrays.
                If esgridPoint IsNot Nothing Then
                    For kBeam = 0 To esgridPoint.Count - 1
                        If gain_dB(kBeam).HasValue Then
                            grid.Add(esgridPoint(kBeam))
                            gain.Add(gain_dB(kBeam).Value)
                        End If
                    Next
                End If

                'sort the arrays
                Dim locations As PointF() = grid.ToArray
                Dim gains As Single() = gain.ToArray
                ' Array.Sort with two arrays sorts gains ascending and moves locations in step.
                ' The backward loop then stores them in descending order. For example, gains 3,
                ' 10, 7 sort to 3, 7, 10 and are stored as 10, 7, 3, so index 0 holds the
                ' strongest point.
                Array.Sort(gains, locations)
                grid.Clear()
                gain.Clear()
                For E = locations.Count - 1 To 0 Step -1
                    grid.Add(locations(E))
                    gain.Add(gains(E))
                Next
            End Sub
        End Class

        <Serializable()>
        Public Class AGGSOCachedGainList
            Inherits List(Of AGGSOCachedGain)
            Public Function Find(beam As cBeamData) As AGGSOCachedGain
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
            ''' <summary>
            ''' Keys are exact Single angles, so a value is reused only when the same angle is
            ''' requested again.
            ''' </summary>
            Public cachedPoints As New Dictionary(Of Single, Single)
            Public Sub New(_beam As cBeamData)
                beam = _beam
            End Sub
            Public Function CachedAGGSO(lng As Single) _
                As Single?

                ' A NaN angle is rejected before any lookup or caching, so NaN never reaches the
                ' dictionary or GainGSO.
                If Double.IsNaN(lng) Then Throw New Exception("Off axis angle is not a valid number")

                Dim val As Single
                If cachedPoints.TryGetValue(lng, val) Then
                    Return val
                Else
                    ' While no pattern has been found, every uncached request tries retrieveCustom
                    ' again, so a beam whose diagrams are added later can still succeed.
                    If cachedCustom Is Nothing Then retrieveCustom()
                    If cachedCustom Is Nothing Then Return Nothing
                    Dim gain As Single?
                    gain = Nothing
                    gain = cachedCustom.GainGSO(lng)
                    ' Each new angle is stored after its first calculation, so later requests for
                    ' that angle skip GainGSO.
                    cachedPoints.Add(lng, gain.Value)
                    Return gain
                End If

            End Function

            ''' <summary>
            ''' Prefers the beam's own aggsoCO diagram. Otherwise it derives one from antennaCO
            ''' using the beam gain. cachedCustom stays Nothing when the beam has no diagrams, has
            ''' neither diagram, lacks a gain, or ToAGGSO returns Nothing.
            ''' </summary>
            Private Sub retrieveCustom()
                If cachedCustom Is Nothing Then
                    If Me.beam.Diagrams Is Nothing Then
                        cachedCustom = Nothing
                    Else
                        If Me.beam.Diagrams.aggsoCO Is Nothing Then
                            If Me.beam.Diagrams.antennaCO Is Nothing OrElse Not Me.beam.Gain.HasValue Then
                            Else
                                Dim aggsoCO = Me.beam.Diagrams.antennaCO.ToAGGSO(Me.beam.Gain.Value)
                                If Not aggsoCO Is Nothing Then
                                    cachedCustom = aggsoCO.ToCustom("")
                                End If

                            End If
                        Else
                            cachedCustom = Me.beam.Diagrams.aggsoCO.ToCustom("")
                        End If
                    End If
                End If
            End Sub

        End Class

    End Class


End Class

End Namespace
