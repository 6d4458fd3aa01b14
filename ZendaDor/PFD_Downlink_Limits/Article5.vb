' Power flux-density limits taken from Article 5 footnotes, each a StandardFixed subclass, and a
' list type that creates seven footnote limits in a fixed order. The three-argument CanApply
' screens the interferer by notice type, frequency band and service classes. Limits that depend on
' where the earth station is add a CanApply overload taking a point, plus an ApplicableRegion that
' returns the area in which the limit is tested. Those areas are built from IDWM country windows
' or an ITU code and kept in non-serialized cache fields. A cache is rebuilt when a different
' interferer group (5.407) or orbital position (5.462A, 5.493) is passed. The 5.462A limit
' computes its PFD per call from the angle of arrival at the earth station, while the other
' classes shown keep the constant PFD set in their constructors.
Namespace PFD_Downlink_Limits

    <Serializable()> _
    Public Class Article5FootnotesList
        Inherits List(Of interfaceLimit)
        Implements interfaceLimitList

        Private _Name As String
        Private _Description As String

        ''' <summary>
        ''' Seven limits are created and appended in footnote order, so each new list already holds
        ''' them before any caller adds more.
        ''' </summary>
        Sub New()
            Me.Name = "Article 5 Footnotes"
            Me.Description = "The limits detailed in footnotes to Article 5"

            Dim vLimits As New List(Of interfaceLimit)

            vLimits.Add(New Article5_407Limit)
            vLimits.Add(New Article5_462ALimit)
            vLimits.Add(New Article5_493Limit)
            vLimits.Add(New Article5_556ALimit)
            vLimits.Add(New Article5_558ALimit)
            vLimits.Add(New Article5_562CLimit)
            vLimits.Add(New Article5_562HLimit)

            Me.AddRange(vLimits.ToArray)

        End Sub

        Public Property Name() As String Implements interfaceLimitList.Name
            Get
                Name = _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Description() As String Implements interfaceLimitList.Description
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Public Function Clone() As PFD_Downlink_Limits.interfaceLimitList Implements PFD_Downlink_Limits.interfaceLimitList.Clone
            Dim n As New Article5FootnotesList
            With n
                .Name = Me.Name
                .Description = Me.Description

                ' New Article5FootnotesList already holds the seven defaults, so without Clear the
                ' copy would end up with fourteen entries.
                .Clear()

                ' Entries are cloned one by one in list order. For the limit classes shown, each
                ' clone carries over Name, Description and blnEnabled, but not cached regions or a
                ' PFD computed by an earlier call.
                For Each o In Me
                    .Add(o.Clone)
                Next

            End With
            Return n
        End Function

    End Class

    ''' <summary>
    ''' Footnote 5.407
    ''' </summary>
    <Serializable()> _
    Public Class Article5_407Limit
        Inherits StandardFixed

        ''' <summary>
        ''' Not serialized, so after deserialization or Clone the region is rebuilt on first use.
        ''' Once built, it is reused while the same iGroup is passed in.
        ''' </summary>
        <NonSerialized()> Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA
        ''' <summary>
        ''' Compared by reference with IsNot, so a different cGroupData object, even one describing
        ''' the same notice, triggers a rebuild.
        ''' </summary>
        <NonSerialized()> Private cachedGroup As Coordination.Data.cGroupData

        ''' <summary>
        ''' Constant limit of -152 in a reference bandwidth of 4.
        ''' </summary>
        Sub New()

            Name = "Article 5, Footnote 5.407"
            Description = "This limit applies in the band 2500 - 2520 MHz in the Mobile Satellite service in Argentina."

            PFD_ReferenceBandwidth = 4
            PFD = -152

        End Sub

        ''' <summary>
        ''' Passes when the interferer overlaps 2500–2520 MHz (given in Hz) and lists any of the
        ''' four MSS classes tested below; notice type is not checked. The frequency test runs
        ''' first, so a group outside the band gets the frequency message whatever its services.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim fApplicable As New Frequency(2500000000, 2520000000)

            If iGroup.Freq.IsOverlap(fApplicable) Then

                ' One matching class is enough; plain MSS and its maritime, aeronautical and land
                ' variants are all accepted.
                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.MSS) OrElse _
                    iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.MSS_Maritime) OrElse _
                    iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.MSS_Aeronautical) OrElse _
                    iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.MSS_Land) Then

                    strMessage = ""
                    Return True
                Else

                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If


            Return False

        End Function

        ''' <summary>
        ''' Point overload: AdminLookup fills chk with the administration code at pt, and only "ARG"
        ''' passes. When the lookup itself fails, the limit is reported as not applicable, with a
        ''' separate message rather than being assumed to apply.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean

            Dim chk As String = ""

            If SharedRoutines.AdminLookup(pt, chk) Then

                If chk = "ARG" Then
                    'Within Argentina
                    strMessage = ""
                    Return True
                Else
                    strMessage = "Earth Station not located in Argentina"
                End If
            Else
                strMessage = "Unable to check location is in territory of notifying administration"
            End If
            Return False
        End Function

        ''' <summary>
        ''' The ARG area is built from the iGroup passed. Later calls with the same iGroup return the
        ''' cached area, and strMessage is left unchanged.
        ''' </summary>
        Public Overrides Function ApplicableRegion(iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA

            ' A Nothing result from ConstructApplicableAreaByITUCode leaves cachedRegion empty, so
            ' the next call tries again; strMessage is never assigned in this method.
            If cachedRegion Is Nothing OrElse cachedGroup IsNot iGroup Then
                cachedRegion = SharedRoutines.ConstructApplicableAreaByITUCode(iGroup, "ARG")
                cachedGroup = iGroup
            End If

            Return cachedRegion

        End Function


        Public Overrides Function Clone() As interfaceLimit
            Return New Article5_407Limit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        ''' <summary>
        ''' Article 5 limits return 501 upward in the order the list constructor adds them.
        ''' </summary>
        Public Overrides Function SortOrder() As Integer
            Return 501
        End Function
    End Class

    ''' <summary>
    ''' Footnote 5.462A
    ''' </summary>
    <Serializable()> _
    Public Class Article5_462ALimit
        Inherits StandardFixed

        ''' <summary>
        ''' Not serialized, so a clone or deserialized copy rebuilds the region. The cached area is
        ''' rebuilt when an iGroup at a different orbital position is passed.
        ''' </summary>
        <NonSerialized()> Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA
        ''' <summary>
        ''' Kept beside cachedRegion because its sat_pos is what the rebuild test compares with the
        ''' interferer's orbital position.
        ''' </summary>
        <NonSerialized()> Private cachedData As ITUAPI.GIMS.ServiceArea_Data

        ''' <summary>
        ''' No PFD is set here; in this class it is assigned only inside
        ''' PFDLimitInsideReferenceBandwidth, from the angle of arrival.
        ''' </summary>
        Sub New()

            Name = "Article 5, Footnote 5.462A"
            Description = "This limit applies in Regions 1 and 3 (except Japan) in the band 8025 - 8400 MHz in the Earth Exploration Satellite service in geostationary satellites."

            PFD_ReferenceBandwidth = 1000

        End Sub

        ''' <summary>
        ''' Applies only to geostationary notices whose frequencies overlap 8025–8400 MHz and whose
        ''' service classes include Meteorology_20. The checks run in that order and the first
        ''' failure sets strMessage.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
                    Dim fApplicable As New Frequency(8025000000, 8400000000)

                    If iGroup.Freq.IsOverlap(fApplicable) Then

                        If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.Meteorology_20) Then

                            strMessage = ""
                            Return True
                        Else
                            strMessage = "Does not apply to interferer services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Only applies to geostationary interferer notices"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False
        End Function

        ''' <summary>
        ''' This is the reverse of the 5.407 test: any administration code except "J" passes, so a
        ''' point in Japan is rejected. A failed lookup also rejects the point.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean

            Dim chk As String = ""
            If SharedRoutines.AdminLookup(pt, chk) Then

                If chk = "J" Then
                    strMessage = "Earth Station in territory of Japan"
                Else
                    strMessage = ""
                    Return True
                End If
            Else
                strMessage = "Unable to check location is in territory of notifying administration"
            End If
            Return False
        End Function

        ''' <summary>
        ''' Built once per orbital position: Regions 1 and 3 (XR1, XR3) as included areas and Japan as an excluded area,
        ''' placed at the interferer's orbital position. Without an orbital position a
        ''' LimitException is thrown.
        ''' </summary>
        Public Overrides Function ApplicableRegion(iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA


            ' A rebuild happens when nothing is cached yet, or when the interferer has an orbital
            ' position different from cachedData.sat_pos. If a cache exists but iGroup or its
            ' position is missing, the old area is returned unchanged; only with an empty cache
            ' does a missing position throw.
            If cachedRegion Is Nothing OrElse cachedData Is Nothing OrElse _
                (iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso _
                 iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso cachedData.sat_pos <> iGroup.Parent.Parent.OrbitalPosition.Value) Then
                If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                    If iGroup.Parent.Parent.OrbitalPosition.HasValue Then

                        ' A fresh Custom area and ServiceArea_Data are made on each rebuild, so an
                        ' area returned by an earlier call is not altered.
                        Dim objRes As New ServiceArea_SpaceStation.Custom
                        Dim o As New ITUAPI.GIMS.ServiceArea_Data
                        objRes.Data = o
                        ' sat_pos records the orbital position this area was built for, which the
                        ' next call's rebuild test compares against.
                        o.sat_pos = iGroup.Parent.Parent.OrbitalPosition.Value

                        Try
                            ' IDWM access is wrapped in Lock and a Finally UnLock, so the lock is
                            ' released even if a country window cannot be retrieved. The caches
                            ' are assigned only after all regions are built, so a failure keeps
                            ' the previous area.
                            ITU_IDWM.Lock()

                            Dim x1 As New ITUAPI.GIMS.Elements.ServiceArea_Region
                            x1.Name = "IDWM:XR1"
                            ' Each region's outline is the IDWM country window for its code,
                            ' passed through PointsRadToDeg and appended to o.regions with
                            ' AddToArray.
                            x1.pos = ZendaDor.BeamDataObjects.GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("XR1").ToArray).ToArray
                            o.regions = ZendaDor.BeamDataObjects.GlobalRoutines.AddToArray(o.regions, x1)

                            Dim x2 As New ITUAPI.GIMS.Elements.ServiceArea_Region
                            x2.Name = "IDWM:XR3"
                            x2.pos = ZendaDor.BeamDataObjects.GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("XR3").ToArray).ToArray
                            o.regions = ZendaDor.BeamDataObjects.GlobalRoutines.AddToArray(o.regions, x2)

                            Dim ExJ As New ITUAPI.GIMS.Elements.ServiceArea_Region
                            ExJ.Name = "IDWM:J"

                            ' The ExRegionNames check keeps IDWM:J from being added to ex_regions
                            ' twice.
                            If Not o.ExRegionNames.Contains(ExJ.Name) Then
                                ExJ.pos = ZendaDor.BeamDataObjects.GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("J").ToArray).ToArray
                                o.ex_regions = ZendaDor.BeamDataObjects.GlobalRoutines.AddToArray(o.ex_regions, ExJ)
                            End If

                            cachedRegion = objRes
                            cachedData = o

                        Finally
                            ITU_IDWM.UnLock()
                        End Try

                    Else
                        ' Reached only when a rebuild is needed; the missing-position case here
                        ' and the missing-group case below give the same message.
                        Throw New LimitException("Unable to retrieve orbital location")
                    End If
                Else
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If

            Return cachedRegion

        End Function

        ''' <summary>
        ''' Uses only objResult.satLong and esLocation; vGroup and iGroup are not read. The angle of
        ''' arrival sets the mask: -135 below 5, rising 0.5 per unit to -125 at 25, and flat above
        ''' that. For example, 15 gives -135 + 0.5·10 = -130, and the values at 5 and 25 meet the
        ''' flat parts exactly.
        ''' </summary>
        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal objResult As Coordination.PFD_DownlinkGSO.Result) As Double

            Dim aoa As Single? = SharedRoutines.AngleOfArrival(objResult.satLong, objResult.esLocation)
            If aoa.HasValue Then

                If aoa.Value < 5 Then
                    Me.PFD = -135
                ElseIf aoa.Value < 25 Then
                    Me.PFD = -135 + 0.5 * (aoa.Value - 5)
                Else
                    Me.PFD = -125
                End If

                ' PFD is overwritten on each call, so it holds the limit for the most recent earth
                ' station.
                Return Me.PFD
            Else
                ' A Nothing angle is reported as an exception rather than falling back to any
                ' fixed value.
                Throw New LimitException("No angle of arrival could be calculated")
            End If

        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Article5_462ALimit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 502
        End Function
    End Class


    ''' <summary>
    ''' Footnote 5.493
    ''' </summary>
    <Serializable()> _
    Public Class Article5_493Limit
        Inherits StandardFixed

        ''' <summary>
        ''' Not serialized, so the region is rebuilt after deserialization or Clone. It is rebuilt
        ''' when an iGroup at a different orbital position is passed.
        ''' </summary>
        <NonSerialized()> Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA
        <NonSerialized()> Private cachedData As ITUAPI.GIMS.ServiceArea_Data

        ''' <summary>
        ''' Constant limit of -111 in a reference bandwidth of 27000.
        ''' </summary>
        Sub New()

            Name = "Article 5, Footnote 5.493"
            Description = "This limit applies in Region 3 in the band 12.5 - 12.75 GHz in the Broadcasting Satellite service outside of the associated service area."

            PFD_ReferenceBandwidth = 27000
            PFD = -111

        End Sub

        ''' <summary>
        ''' Passes when the interferer overlaps 12.5–12.75 GHz and lists Fixed_0, BSS_Sound or
        ''' BSS_TV; notice type is not checked here.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            Dim fApplicable As New Frequency(12500000000, 12750000000)

            If iGroup.Freq.IsOverlap(fApplicable) Then

                If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.Fixed_0) OrElse _
                    iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_Sound) OrElse iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.BSS_TV) Then

                    strMessage = ""
                    Return True
                Else

                    strMessage = "Does not apply to interferer services"
                End If
            Else
                strMessage = "Does not apply to interferer frequency range"
            End If


            Return False
        End Function

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            'Geographically determined PFD mask - applied outside associated area

            If iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Diagrams IsNot Nothing AndAlso iGroup.SANumber.HasValue Then
                ' The associated service area is looked up by SANumber in the parent's diagrams.
                ' The limit is rejected only when that area is found and contains pt; a missing
                ' parent, diagrams, SANumber or area all count as applicable.
                Dim assocSA As ZendaDor.ServiceArea_SpaceStation.interfaceSpaceStationSA = iGroup.Parent.Diagrams.FindSA(iGroup.SANumber.Value, True)

                If assocSA IsNot Nothing Then
                    ' InsideSA decides containment for the found area; a point inside means the
                    ' mask does not apply there.
                    If assocSA.InsideSA(pt) Then
                        strMessage = "Earth Station is inside associated service area"
                    Else
                        strMessage = ""
                        Return True
                    End If

                Else
                    strMessage = ""
                    Return True
                End If

            Else
                strMessage = ""
                Return True
            End If

            Return False
        End Function

        Public Overrides Function ApplicableRegion(iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA

            ' The caching rules are the same as for the 5.462A region, but the area is XR3 alone,
            ' with no excluded regions.
            If cachedRegion Is Nothing OrElse cachedData Is Nothing OrElse _
                (iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso _
                 iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso cachedData.sat_pos <> iGroup.Parent.Parent.OrbitalPosition.Value) Then
                If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                    If iGroup.Parent.Parent.OrbitalPosition.HasValue Then

                        ' Here the area objects are created after Lock inside the Try, and the
                        ' caches change only once XR3 has been fully retrieved.
                        Try
                            ITU_IDWM.Lock()

                            Dim objRes As New ServiceArea_SpaceStation.Custom
                            Dim o As New ITUAPI.GIMS.ServiceArea_Data
                            objRes.Data = o
                            o.sat_pos = iGroup.Parent.Parent.OrbitalPosition.Value

                            Dim x1 As New ITUAPI.GIMS.Elements.ServiceArea_Region
                            x1.Name = "IDWM:XR3"
                            x1.pos = ZendaDor.BeamDataObjects.GlobalRoutines.PointsRadToDeg(ITU_IDWM.RetrieveCountryWindow("XR3").ToArray).ToArray
                            o.regions = ZendaDor.BeamDataObjects.GlobalRoutines.AddToArray(o.regions, x1)

                            cachedRegion = objRes
                            cachedData = o
                        Finally
                            ITU_IDWM.UnLock()
                        End Try
                    Else
                        ' Thrown only on a rebuild; when an area is already cached, a missing
                        ' position returns the old area instead.
                        Throw New LimitException("Unable to retrieve orbital location")
                    End If
                Else
                    Throw New LimitException("Unable to retrieve orbital location")
                End If


            End If

            Return cachedRegion

        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Article5_493Limit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 503
        End Function
    End Class


    ''' <summary>
    ''' Footnote 5.556A
    ''' </summary>
    <Serializable()> _
    Public Class Article5_556ALimit
        Inherits StandardFixed


        ''' <summary>
        ''' Constant limit of -147 in a reference bandwidth of 100000.
        ''' </summary>
        Sub New()

            Name = "Article 5, Footnote 5.556A"
            Description = "This limit applies to the bands 54.25-56.9 GHz, 57-58.2 GHz and 59-59.3 GHz in the inter-satellite service for satellites in the geostationary-satellite orbit. Note that the limit applies at all altitudes from 0km to 100km above the Earth's surface, but this limit only checks on the Earth's surface."

            PFD_ReferenceBandwidth = 100000
            PFD = -147

        End Sub

        ''' <summary>
        ''' Requires a geostationary notice, an overlap with one of the three bands below and the
        ''' InterSatellite class; the first failing check sets strMessage.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
                    ' These are 54.25–56.9, 57–58.2 and 59–59.3 GHz in Hz. The 56.9–57 GHz gap
                    ' between the first two is covered by the 5.558A limit, which has the same PFD
                    ' and reference bandwidth.
                    Dim fApplicable As New Frequencies({New Frequency(54250000000, 56900000000), _
                                                        New Frequency(57000000000, 58200000000), _
                                                        New Frequency(59000000000, 59300000000)}.ToList, False)

                    If iGroup.Freq.IsOverlap(fApplicable) Then

                        If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.InterSatellite) Then

                            strMessage = ""
                            Return True
                        Else
                            strMessage = "Does not apply to interferer services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Only applies to geostationary interferer notices"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Article5_556ALimit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 504
        End Function
    End Class


    ''' <summary>
    ''' Footnote 5.558A
    ''' </summary>
    <Serializable()> _
    Public Class Article5_558ALimit
        Inherits StandardFixed


        Sub New()

            Name = "Article 5, Footnote 5.558A"
            Description = "This limit applies to the bands 56.9-57 GHz in the inter-satellite service for satellites in the geostationary-satellite orbit. Note that the limit applies at all altitudes from 0km to 100km above the Earth's surface, but this limit only checks on the Earth's surface."

            PFD_ReferenceBandwidth = 100000
            PFD = -147

        End Sub

        ''' <summary>
        ''' Uses the same notice-type and InterSatellite checks as 5.556A, applied to the single
        ''' 56.9–57 GHz band.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
                    Dim fApplicable As Frequency = New Frequency(56900000000, 57000000000)

                    If iGroup.Freq.IsOverlap(fApplicable) Then

                        If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.InterSatellite) Then

                            strMessage = ""
                            Return True
                        Else
                            strMessage = "Does not apply to interferer services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Only applies to geostationary interferer notices"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Article5_558ALimit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 505
        End Function
    End Class


    ''' <summary>
    ''' Footnote 5.562C
    ''' </summary>
    <Serializable()> _
    Public Class Article5_562CLimit
        Inherits StandardFixed


        ''' <summary>
        ''' Constant limit of -148 in a reference bandwidth of 1000, for 116–122.25 GHz.
        ''' </summary>
        Sub New()

            Name = "Article 5, Footnote 5.562C"
            Description = "This limit applies to the bands 116-122.25 GHz in the inter-satellite service for satellites in the geostationary-satellite orbit. Note that the limit applies at all altitudes from 0km to 100km above the Earth's surface, but this limit only checks on the Earth's surface."

            PFD_ReferenceBandwidth = 1000
            PFD = -148
        End Sub

        ''' <summary>
        ''' Uses the same geostationary and InterSatellite checks as 5.556A; only the band,
        ''' 116–122.25 GHz, differs.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = FilingData.NoticeData.typNoticeType.Geo Then
                    Dim fApplicable As Frequency = New Frequency(116000000000, 122250000000)

                    If iGroup.Freq.IsOverlap(fApplicable) Then

                        If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.InterSatellite) Then

                            strMessage = ""
                            Return True
                        Else
                            strMessage = "Does not apply to interferer services"
                        End If
                    Else
                        strMessage = "Does not apply to interferer frequency range"
                    End If
                Else
                    strMessage = "Only applies to geostationary interferer notices"
                End If
            Else
                strMessage = "Interferer data required"
            End If

            Return False
        End Function

        Public Overrides Function Clone() As interfaceLimit
            Return New Article5_562CLimit With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function SortOrder() As Integer
            Return 506
        End Function
    End Class


End Namespace
