' Decides whether the Article 21.16 Case 17 Region 3 limit applies and computes it. The group test
' mirrors Case 17 Region 1 but uses the wider 12.2–12.75 GHz band. The location test only requires
' the point to lie in ITU Region 3, with no country list and no frequency check. ApplicableRegion
' returns a single IDWM outline coded XR3, cached per instance with its orbital position, and the
' limit uses the same angle-based function as Region 1.
Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 17 Region 3
    ''' </summary>
    <Serializable()> Public Class Article21_16Limit17Region3
        Inherits StandardFixed

        ''' <summary>
        ''' This area is serialized with the object, while cachedSatPos is NonSerialized. After
        ''' deserialization the Nothing position forces one rebuild on the next call that supplies a
        ''' position.
        ''' </summary>
        Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing

        ''' <summary>
        ''' Orbital position the cached area was built for.
        ''' </summary>
        <NonSerialized()> Private cachedSatPos As Double? = Nothing

        ''' <summary>
        ''' Reference bandwidth 4, the same as the Region 1 case.
        ''' </summary>
        Public Sub New()
            Name = "Article 21.16 Limit (Case 17) Region 3"
            Description = "12.2 - 12.75 GHz (Region 3). Fixed-satellite (space-to-earth) service for geostationary-satellite orbit."
            PFD_ReferenceBandwidth = 4
        End Sub


        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' Each failed test returns False with its own message. The notice type is read two
            ' levels up, from iGroup.Parent.Parent.
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = ITU_Circular_Letters.Reference_Network.eNoticeTypes.GSO_Space_Station Then
                    ' 12.2 to 12.75 GHz in Hz, starting 0.3 GHz lower than the Region 1 case.
                    Dim testFreqs As Frequency = New Frequency(12200000000, 12750000000)
                    If iGroup.Freq.IsOverlap(testFreqs) Then
                        If iGroup.ServiceClasses.Contains(FilingData.ServiceClassData.typClass.FSS) Then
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
        ''' Location-only test: any point that RegionLookup places in Region 3 passes. Unlike the
        ''' Region 1 class, this overload checks neither frequency nor administration.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            If Main.ITU_IDWM Is Nothing Then
                strMessage = "Unable to check location is in necessary territory"
            Else
                'only applicable to ITU Region 3. Just use IDWM ...
                Dim Region As Integer
                ' Region comes back through the ByRef argument, and a False return means the point
                ' could not be placed.
                If (SharedRoutines.RegionLookup(pt, Region)) Then
                    If Region = 3 Then
                        strMessage = ""
                        Return True
                    Else
                        strMessage = "Earth Station not in ITU Region 3"
                    End If
                Else
                    strMessage = "Unable to check location is in correct territory"
                End If
            End If

            Return False
        End Function

        Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
            ' Once built, the same area is returned until a call passes a different orbital position.
            If cachedRegion Is Nothing OrElse (iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue AndAlso (Not cachedSatPos.HasValue OrElse cachedSatPos.Value <> CDbl(iGroup.Parent.Parent.OrbitalPosition))) Then
                If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                    Dim ret As New ServiceArea_SpaceStation.Custom
                    Dim sas As New ITUAPI.GIMS.ServiceArea_Data
                    ret.Data = sas
                    sas.sat_pos = CDbl(iGroup.Parent.Parent.OrbitalPosition)

                    Try
                        ' The lock is held only for the single XR3 lookup, and Finally releases
                        ' it. The cache changes only after the lookup succeeds.
                        Main.ITU_IDWM.Lock()
                        'get the shape
                        Dim toAdd As New ITUAPI.GIMS.Elements.ServiceArea_Region
                        ' A single region named IDWM:XR3 is taken from IDWM, with no per-country
                        ' outlines merged in.
                        toAdd.Name = "IDWM:XR3"
                        toAdd.pos = BeamDataObjects.GlobalRoutines.PointsRadToDeg(Main.ITU_IDWM.RetrieveCountryWindow("XR3").ToArray).ToArray
                        sas.regions = BeamDataObjects.GlobalRoutines.AddToArray(sas.regions, toAdd)

                        cachedRegion = ret
                        cachedSatPos = sas.sat_pos
                    Finally
                        Main.ITU_IDWM.UnLock()
                    End Try
                Else
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If

            Return cachedRegion
        End Function

        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            ' LimitException is thrown when no angle can be computed, so no limit is ever returned
            ' without an angle.
            Dim theta As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)

            If (theta.HasValue) Then
                'calculate limit....
                If theta.Value <= 5 Then
                    ' Examples: theta = 5 gives -148; theta = 20 gives -148 + 0.5 × 15 = -140.5;
                    ' theta = 40 gives -138.
                    PFD = -148
                ElseIf theta < 25 Then
                    PFD = -148 + (0.5 * (theta.Value - 5))
                Else
                    PFD = -138
                End If

                Return PFD
            Else
                'No angle of arrival could be calculated
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            ' The new instance gets fresh caches; only Name, Description and blnEnabled carry
            ' over.
            Return New Article21_16Limit17Region3 With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' 616, next after Case 17 Region 1.
            Return 616
        End Function
    End Class
End Namespace
