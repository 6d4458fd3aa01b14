Imports ZendaDor.Coordination.Data

Namespace PFD_Downlink_Limits
''' <summary>
''' All lookups share the single Main.ITU_IDWM instance. Each holds its Lock and releases it in
''' Finally, even when the lookup throws.
''' </summary>
Module SharedRoutines

    Private cacheCountry As Dictionary(Of PointF, String) = New Dictionary(Of PointF, String)
    Private cacheAdmin As Dictionary(Of PointF, String) = New Dictionary(Of PointF, String)

    ''' <summary>
    ''' Returns False only when IDWM is not loaded, and then leaves intRegion unchanged. Lookup
    ''' errors propagate as exceptions. Input is in degrees and is converted to radians.
    ''' </summary>
    Function RegionLookup(ByVal pt As PointF, ByRef intRegion As Integer) As Boolean
        'IDWM API Use only
        If Main.ITU_IDWM Is Nothing Then Return False

        'Convert degrees to radians
        Dim pt2 As PointF = PointToRad(pt)

        'Lookup the region
        Try
            Main.ITU_IDWM.Lock()

            intRegion = Main.ITU_IDWM.RegionFromPoint(pt2)
            Return True
        Finally
            Main.ITU_IDWM.UnLock()
        End Try
    End Function
    Function CountryLookup(ByVal pt As PointF, ByRef ctry As String) As Boolean
        'IDWM API Use only
        If Main.ITU_IDWM Is Nothing Then Return False

        'Lookup catch
        If cacheCountry.ContainsKey(pt) Then
            ctry = cacheCountry(pt)
            Return True
        End If

        'Convert degrees to radians
        Dim pt2 As PointF = PointToRad(pt)

        'Lookup the country
        Try
            Main.ITU_IDWM.Lock()

            ctry = Main.ITU_IDWM.CountryCodeFromPoint(pt2)
            Return True
        Finally
            Main.ITU_IDWM.UnLock()
        End Try
    End Function
    Function AdminLookup(ByVal pt As PointF, ByRef adm As String) As Boolean
        If Main.ITU_IDWM Is Nothing Then Return False


        'Lookup catch
        If cacheAdmin.ContainsKey(pt) Then
            adm = cacheAdmin(pt)
            Return True
        End If

        'Lookup Country
        Dim strCtry As String = ""
        ' CountryLookup takes and releases the IDWM lock itself, so the lock below is taken only
        ' after that release.
        If CountryLookup(pt, strCtry) Then

            'Lookup the administration
            Try
                Main.ITU_IDWM.Lock()

                adm = Main.ITU_IDWM.CountryCodeToAdministration(strCtry)
                Return True
            Finally
                Main.ITU_IDWM.UnLock()
            End Try
        Else
            Return False
        End If


    End Function
    Function AngleOfArrival(ByVal satLong As Single, ByVal esLocation As PointF) As Single?
        ' The satellite longitude and station coordinates are given in degrees and converted to
        ' radians. The elevation is converted back to degrees.
        Dim hod As New Hodocentric(ToRad(satLong))
        Dim sng As Double? = hod.ElevationAngle(New PointF(ToRad(esLocation.X), ToRad(esLocation.Y)))
        ' Math.Abs drops the sign, so an elevation below the horizon comes back positive. Returns
        ' Nothing when no elevation is found.
        If sng.HasValue Then Return ToDeg(CSng(Math.Abs(sng.Value)))

        Return Nothing
    End Function
    ''' <summary>
    ''' Looks only at results whose sGain equals the interferer's gain. It returns the passing
    ''' result with the smallest Delta, or the failing one with the largest Delta when none passes.
    ''' Example: passing deltas 3 and 1 give the index of 1; failing deltas 2 and 5 with no pass
    ''' give the index of 5. It returns Nothing when no gain matches, and blnFoundPointing then
    ''' stays False.
    ''' </summary>
    Function Article21_16CommentApplied_WorstCase(ByVal obj As interfaceLimit, ByVal vGroup As cGroupData, ByVal iGroup As cGroupData, ByVal lst As List(Of Coordination.PFD_DownlinkGSO.Result), ByRef blnFoundPointing As Boolean, ByVal ct As System.Threading.CancellationToken) As Integer?
        'Criteria: Article 21.16 Table 21-4 Note:
        '      '         Greece(Administrations) [GRC19MOD845084] (MOD) 27-Dec-2019 14: 03: 28
        '      '         ADD
        '      '         „の MOD GRC19A2A6A1_1
        '      '         The limits mentioned in Tables 21-4 and 21-5 apply to earth stations
        '      '        where the antenna of the earth station is pointing within ± 2° of any 
        '      '        spacecraft belonging to an FSS system in any space station operating 
        '      '        in the 12.5-12.75 GHz band.This limitation applies across the tabulated 
        '      '        elevation angle range, i.e. pointings at angles in elevation and azimuth, 
        '      '        that differ from the pointing angles required to communicate with the FSS 
        '      '        space station by not more than ± 2°. う


        Dim delta As Double? = Nothing
        Dim deltaLost As Double? = Nothing
        Dim index As Integer? = Nothing

        blnFoundPointing = False

        For i As Integer = 0 To lst.Count - 1

            Dim resultTarget As Coordination.PFD_DownlinkGSO.Result = lst(i)

            'note: calculation is only performed where gain matches the interferer gain
            If resultTarget IsNot Nothing AndAlso iGroup IsNot Nothing AndAlso iGroup.Parent IsNot Nothing AndAlso iGroup.Parent.Gain.HasValue AndAlso resultTarget.sGain = iGroup.Parent.Gain.Value Then

                ' Gains are compared for exact equality.
                blnFoundPointing = True

                If obj.Pass(vGroup, iGroup, resultTarget) Then
                    Dim tmp As Double = obj.Delta(vGroup, iGroup, resultTarget)

                    If delta Is Nothing OrElse tmp < delta Then
                        index = i
                        delta = tmp
                    End If

                Else
                    'Calculate and record "fail delta" if no pass has been discovered yet
                    If delta Is Nothing Then
                        ' Failing results count only until the first pass. A later pass replaces
                        ' the failing index.
                        Dim tmp As Double = obj.Delta(vGroup, iGroup, resultTarget)

                        If deltaLost Is Nothing OrElse tmp > deltaLost Then
                            index = i
                            deltaLost = tmp
                        End If
                    End If
                End If
            End If
            ' Checked on every item, matching or not, so a long list can be cancelled midway.
            ct.ThrowIfCancellationRequested()
        Next

        Return index
    End Function
    Function PointToRad(ByVal pt As PointF) As PointF
        Return New PointF(ToRad(pt.X), ToRad(pt.Y))
    End Function
    Private Function ToRad(ByVal sng As Single) As Single
        Return sng * Math.PI / 180
    End Function
    Private Function ToDeg(ByVal sng As Single) As Single
        Return sng * 180 / Math.PI
    End Function
    ''' <summary>
    ''' Throws LimitException when there is no orbital position. The country outline is fetched in
    ''' radians under the IDWM lock and stored in degrees.
    ''' </summary>
    Function ConstructApplicableAreaByITUCode(ByVal group As cGroupData, ByVal strCode As String) As ServiceArea_SpaceStation.Custom
        'Load many polygons on a single service area
        If group IsNot Nothing AndAlso group.Parent IsNot Nothing AndAlso group.Parent.Parent IsNot Nothing AndAlso group.Parent.Parent.OrbitalPosition.HasValue Then

            Try
                Main.ITU_IDWM.Lock()

                'Construct the service area
                Dim objRes As New ServiceArea_SpaceStation.Custom
                Dim objData As New ITUAPI.GIMS.ServiceArea_Data : objRes.Data = objData
                objData.sat_pos = group.Parent.Parent.OrbitalPosition.Value

                'Construct region(s)
                Dim objRegion As New ITUAPI.GIMS.Elements.ServiceArea_Region
                objRegion.Name = "IDWM:" & strCode
                objRegion.pos = BeamDataObjects.GlobalRoutines.PointsRadToDeg(Main.ITU_IDWM.RetrieveCountryWindow(strCode).ToArray).ToArray
                objData.regions = BeamDataObjects.GlobalRoutines.AddToArray(objData.regions, objRegion)

                Return objRes
            Finally
                Main.ITU_IDWM.UnLock()
            End Try
        Else
            Throw New LimitException("Unable to retrieve orbital location")
        End If
    End Function
    Function ConstructApplicableAreaByITUCode(ByVal group As cGroupData, ByVal lstCode As List(Of String)) As ServiceArea_SpaceStation.Custom
        'Load many polygons on a single service area
        If group IsNot Nothing AndAlso group.Parent IsNot Nothing AndAlso group.Parent.Parent IsNot Nothing AndAlso group.Parent.Parent.OrbitalPosition.HasValue Then

            Try
                Main.ITU_IDWM.Lock()

                'Construct the service area
                Dim objRes As New ServiceArea_SpaceStation.Custom
                Dim objData As New ITUAPI.GIMS.ServiceArea_Data : objRes.Data = objData
                objData.sat_pos = group.Parent.Parent.OrbitalPosition.Value

                'Construct region(s)
                For Each strCode As String In lstCode
                    Dim objRegion As New ITUAPI.GIMS.Elements.ServiceArea_Region
                    objRegion.Name = "IDWM:" & strCode
                    ' Codes already added are skipped by region name, so a repeated code yields
                    ' one polygon. An empty list gives an area with no regions.
                    If objData.RegionNames.Contains(objRegion.Name) Then Continue For

                    objRegion.pos = BeamDataObjects.GlobalRoutines.PointsRadToDeg(Main.ITU_IDWM.RetrieveCountryWindow(strCode).ToArray).ToArray
                    objData.regions = BeamDataObjects.GlobalRoutines.AddToArray(objData.regions, objRegion)
                Next
                Return objRes
            Finally
                Main.ITU_IDWM.UnLock()
            End Try

        Else
            Throw New LimitException("Unable to retrieve orbital location")
        End If
    End Function


End Module
End Namespace
