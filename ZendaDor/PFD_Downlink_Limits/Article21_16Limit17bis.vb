' Decides whether the Article 21.16 Case 17bis limit (13.4–13.65 GHz, Region 1) applies and
' computes it from the angle of arrival. CanApply screens the interfering group by GSO notice
' type, band overlap and FSS class. The point overload accepts any Region 1 location whose group
' overlaps the band. ApplicableRegion supplies the IDWM outline coded XR1, cached per instance
' against its orbital position, and the limit has four pieces: rising, flat, falling, then flat.
Namespace PFD_Downlink_Limits
    ''' <summary>
    ''' Article 21.16 Limit Case 17bis
    ''' </summary>
    <Serializable> Public Class Article21_16Limit17bis
        Inherits StandardFixed


        ''' <summary>
        ''' Both cache fields are NonSerialized, so a deserialized object starts with no area and a
        ''' position of 0, and it builds the area on first use.
        ''' </summary>
        <NonSerialized()> Private cachedRegion As ServiceArea_SpaceStation.interfaceSpaceStationSA = Nothing
        ''' <summary>
        ''' A plain Double that is 0 until the first build. The cachedRegion Is Nothing test, not
        ''' this value, decides when the first build happens.
        ''' </summary>
        <NonSerialized()> Private cachedSatPos As Double

        Public Sub New()
            Name = "Article 21.16 Limit (Case 17bis)"
            Description = "13.4 - 13.65 GHz (Region 1). Fixed-satellite (space-to-earth) service for geostationary-satellite orbit."

            PFD_ReferenceBandwidth = 4
        End Sub

        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As Boolean
            ' Each failed test returns False with its own message, and the notice type is read
            ' from iGroup.Parent.Parent.
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing Then
                If iGroup.Parent.Parent.NoticeType = ITU_Circular_Letters.Reference_Network.eNoticeTypes.GSO_Space_Station Then
                    ' 13.4 to 13.65 GHz, in Hz.
                    Dim testFreqs As Frequency = New Frequency(13400000000, 13650000000)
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
        ''' Checks Region 1 and then band overlap, with no administration lookup. A missing IDWM and
        ''' a failed RegionLookup both return the same message.
        ''' </summary>
        Public Overrides Function CanApply(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal pt As System.Drawing.PointF, ByRef strMessage As String) As Boolean
            If Main.ITU_IDWM Is Nothing Then
                strMessage = "Unable to check location is in necessary territory"
            Else
                'only applicable to ITU Region 1. Just use IDWM ...
                Dim Region As Integer
                If (SharedRoutines.RegionLookup(pt, Region)) Then
                    If Region = 1 Then
                        ' The band is built inline here rather than shared with the first
                        ' overload, so both places must change together.
                        If iGroup.Freq.IsOverlap(New Frequency(13400000000, 13650000000)) Then
                            strMessage = ""
                            Return True
                        Else
                            strMessage = "Does not apply to interferer frequency range"
                        End If
                    Else
                        strMessage = "Earth Station not in correct ITU Region"
                    End If
                Else
                    strMessage = "Unable to check location is in necessary territory"
                End If
            End If

            Return False
        End Function

        Public Overrides Function ApplicableRegion(ByVal iGroup As Coordination.Data.cGroupData, ByRef strMessage As String) As ServiceArea_SpaceStation.interfaceSpaceStationSA
            ' Cached per instance: once built, the same area is returned until iGroup gives a
            ' different orbital position.
            Dim curPos As Double? = Nothing
            ' curPos stays Nothing when any link from iGroup to its orbital position is missing.
            ' Only a known position can replace an existing area.
            If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                curPos = CDbl(iGroup.Parent.Parent.OrbitalPosition)
            End If
            ' Example: with an area built for 13.0, a call at 13.0 reuses it and a call at 20.0
            ' rebuilds it. A call with no position reuses whatever is cached.
            If cachedRegion Is Nothing OrElse (curPos.HasValue AndAlso curPos.Value <> cachedSatPos) Then
                If iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Parent IsNot Nothing AndAlso iGroup.Parent.Parent.OrbitalPosition.HasValue Then
                    Try
                        ' Here the lock is taken before the area objects are created, so the whole
                        ' build runs under it. Finally releases the lock, and the cache changes
                        ' only after the XR1 lookup succeeds.
                        Main.ITU_IDWM.Lock()
                        Dim ret As New ServiceArea_SpaceStation.Custom
                        Dim sas As New ITUAPI.GIMS.ServiceArea_Data
                        ret.Data = sas
                        sas.sat_pos = CDbl(iGroup.Parent.Parent.OrbitalPosition)

                        Dim toAdd As New ITUAPI.GIMS.Elements.ServiceArea_Region
                        toAdd.Name = "IDWM:XR1"
                        toAdd.pos = BeamDataObjects.GlobalRoutines.PointsRadToDeg(Main.ITU_IDWM.RetrieveCountryWindow("XR1").ToArray).ToArray
                        sas.regions = BeamDataObjects.GlobalRoutines.AddToArray(sas.regions, toAdd)

                        cachedRegion = ret
                        cachedSatPos = sas.sat_pos
                    Finally
                        Main.ITU_IDWM.UnLock()
                    End Try
                Else
                    ' Reached only when no area is cached and iGroup supplies no orbital position.
                    Throw New LimitException("Unable to retrieve orbital location")
                End If
            End If

            Return cachedRegion
        End Function

        Public Overrides Function PFDLimitInsideReferenceBandwidth(ByVal vGroup As Coordination.Data.cGroupData, ByVal iGroup As Coordination.Data.cGroupData, ByVal obj As Coordination.PFD_DownlinkGSO.Result) As Double
            Dim theta As Single? = SharedRoutines.AngleOfArrival(obj.satLong, obj.esLocation)

            If (theta.HasValue) Then
                'calculate limit....
                If theta.Value < 25 Then
                    ' The pieces are -159 + 0.4θ below 25, -149 from 25 to 80, a fall of 0.5 per
                    ' unit up to 84, and -151 beyond. Examples: θ = 10 gives -155 and θ = 82 gives
                    ' -150. At 25 the first formula would give -149, matching the flat piece.
                    PFD = -159 + (0.4 * theta.Value)
                ElseIf theta < 80 Then
                    PFD = -149
                ElseIf theta < 84 Then
                    PFD = -149 - (0.5 * (theta.Value - 80))
                Else
                    PFD = -151
                End If
                Return PFD
            Else
                'No angle of arrival could be calculated
                Throw New LimitException("No angle of arrival could be calculated")
            End If
        End Function

        Public Overrides Function Clone() As interfaceLimit
            ' The copy gets fresh, empty caches.
            Return New Article21_16Limit17bis With {.Name = Me.Name, .Description = Me.Description, .blnEnabled = Me.blnEnabled}
        End Function

        Public Overrides Function AllowArticle21SteerableMethod() As Boolean
            Return True
        End Function

        Public Overrides Function SortOrder() As Integer
            ' 617.
            Return 617
        End Function
    End Class
End Namespace
