Imports ZendaDor
Imports ZendaDor.Coordination.Data

''' <summary>
''' The Calculation forms' own calculation (Appendix 8 downlink) and the footnote rules of RR 9.11A
''' that name service classes by their position in typClass.
''' </summary>
Public Class CalculationTests

    Private Shared Function Appendix8Downlink(ByVal sngInterfererPosition As Single) As Coordination.Appendix8.Result
        ' Defaults: victim at 0°, its earth station at (0°, 0°), 200 K, 3800 MHz; interferer beam 30 dBi, -50 dBW/Hz.
        Dim init As New frmAppendix8_Downlink.InitObject
        init.currentData.blnUsePolarisation = False
        init.currentData.iData.Notice = New gNoticeData(New cNoticeData With {.OrbitalPosition = sngInterfererPosition})
        Dim strError As String = ""
        Dim res As Coordination.Appendix8.Result = frmAppendix8_Downlink.ConstructResult(init.currentData, strError)
        Assert.Equal("", strError)
        Return res
    End Function

    <Fact>
    Public Sub Appendix8Downlink_TakesThePathToTheInterfererAndRisesAsItComesCloser()
        Dim res4 As Coordination.Appendix8.Result = Appendix8Downlink(4)
        Dim iDist As Single = Coordination.Appendix8.AP8_DistanceEStoSat(4, New PointF(0, 0))
        Assert.Equal(iDist, res4.PathLength, 1)
        Assert.Equal(20 * Math.Log10(3800) + 20 * Math.Log10(iDist) + 32.45, res4.FSL, 0.01)
        Assert.Equal(30.0F, res4.iTransmitGain, 3)     ' beam peak + relative gain 0 at the earth station
        Assert.Equal(-50.0F, res4.iPSD, 3)
        Assert.Equal(200.0, res4.T, 3)
        Assert.Equal(res4.DeltaT / 200 * 100, res4.DeltaToverT, 6)

        Dim res2 As Coordination.Appendix8.Result = Appendix8Downlink(2)
        Assert.True(res2.vReceiveGain > res4.vReceiveGain)
        Assert.True(res2.DeltaToverT > res4.DeltaToverT)
    End Sub

    <Fact>
    Public Sub RR9_11A_MatchesClassesByPositionAndSpaceOperationOnItsOwn()
        Dim overlap As New Frequencies(New List(Of Frequency) From {New Frequency("136.9", "137.1")}, False)
        Dim applies = Function(lstClasses As List(Of FilingData.ServiceClassData.typClass))
                          Dim vNotice As New cNoticeData, iNotice As New cNoticeData
                          Dim vBeam As New cBeamData, iBeam As New cBeamData          ' both downlink
                          Dim vGroup As New cGroupData, iGroup As New cGroupData
                          vNotice.AddBeam(vBeam) : iNotice.AddBeam(iBeam)
                          vBeam.AddGroup(vGroup) : iBeam.AddGroup(iGroup)
                          iGroup.ServiceClasses = lstClasses
                          Return New RR9_11A().Applies(overlap, vGroup, iGroup)
                      End Function

        ' Land mobile-satellite (TYPE8) is on both 137 MHz lists: 137-137.025 and 137.025-137.175.
        Dim res = applies({FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.FSS}.ToList)
        Assert.Equal(2, res.Count)
        Assert.Equal(137000000L, res(0).Freq.Data(0).Min)
        Assert.Equal(137025000L, res(0).Freq.Data(0).Max)
        Assert.Equal(FilingData.ServiceClassData.typClass.MSS_Land, Assert.Single(res(0).Services))
        Assert.Equal(137100000L, res(1).Freq.Data(0).Max)

        ' Fixed-satellite is on neither; space telemetry (TYPE12) counts for every rule by itself.
        Assert.Empty(applies({FilingData.ServiceClassData.typClass.FSS}.ToList))
        Assert.Equal(2, applies({FilingData.ServiceClassData.typClass.Space_Telemetry}.ToList).Count)
    End Sub

    <Fact>
    Public Sub Appendix8_CopyOfAHolderWithoutEarthStationLocationGainsNone()
        ' Undo, redo and reset restore such copies: the downlink copy must still have no location to calculate at.
        Dim down As New frmAppendix8_Downlink.InitObject
        down.currentData.vES = Nothing
        Dim strError As String = ""
        Assert.Null(frmAppendix8_Downlink.ConstructResult(down.currentData.Clone(), strError))
        Assert.Equal("No victim earth station location.", strError)

        Dim up As New frmAppendix8_Uplink.InitObject
        up.currentData.iES = Nothing
        Assert.Null(up.currentData.Clone().iES)
    End Sub

    <Fact>
    Public Sub Appendix8Assignments_DownlinkStrapInsideAnNGMARange_CarriesThatNGMA()
        ' Strap 3 ties the victim's 3400 MHz downlink (the strap's default beam and frequency) to the NGMA of straps 1 to 5,
        ' whose noise temperature and gain the Case I overall result then uses.
        Dim vNotice As New cNoticeData, vBeam As New cBeamData, vGroup As New cGroupData, iGroup As New cGroupData
        Dim ngma As New cNGMAData With {.StrapID_From = 1, .StrapID_To = 5}
        vNotice.AddBeam(vBeam) : vBeam.AddGroup(vGroup) : vNotice.AddStrap(New cStrapData With {.StrapID = 3}) : vNotice.AddNGMA(ngma)
        vGroup.Freq = New Frequencies(New List(Of Frequency) From {New Frequency("3399", "3401")}, False)
        iGroup.Freq = New Frequencies(New List(Of Frequency) From {New Frequency("3390", "3410")}, False)
        Dim assignment As Coordination.Appendix8.AssignmentData = Assert.Single(Coordination.Appendix8.AP8_AssignmentData(vGroup, iGroup))
        Assert.Same(ngma, assignment.objNGMA)
        Assert.Equal(3, assignment.objStrap.StrapID)
    End Sub

    <Fact>
    Public Sub Appendix8StrapCache_KeepsTheLargerDeltaTOfABeamAndFrequency()
        ' Two strap scan results for beam "B" at 3400 MHz: iPSD -200 gives about 724 K, -210 about 72 K.
        Dim result = Function(sngPSD As Single) New Coordination.Appendix8.Result With {.iPSD = sngPSD, .Noise = 500}
        Dim up As New Coordination.Appendix8.DataCache.StrappedUplinkList
        up.Add("B", 3400, New Coordination.Appendix8.ResultCaseI_Uplink With {.Result = result(-210)})
        Dim worstUp As New Coordination.Appendix8.ResultCaseI_Uplink With {.Result = result(-200)}
        Assert.Same(worstUp, up.Add("B", 3400, worstUp).data)
        Dim down As New Coordination.Appendix8.DataCache.StrappedDownlinkList
        Dim worstDown As New Coordination.Appendix8.ResultCaseI_Downlink With {.Result = result(-200)}
        down.Add("B", 3400, worstDown)
        Assert.Same(worstDown, down.Add("B", 3400, New Coordination.Appendix8.ResultCaseI_Downlink With {.Result = result(-210)}).data)
    End Sub

    <Fact>
    Public Sub Appendix30BAnnex4UplinkReport_GivesTheUplinkDegradationInFull()
        ' C -170 dBW/Hz (PSD -50, gains 50 + 30, FSL 200), I -185 dBW/Hz: C/I 15 dB. 500 K: C/N 31.6 dB, so the
        ' uplink reference is its cap of 30 dB (the downlink one would be 26.65), a degradation of 15 dB.
        Dim res As New Coordination.Appendix30B_Annex4.Result(-50, -55, 50, 500, 30, 200, 38000, 45, 25, 200, 38500, 3, Nothing)
        Dim g As New frmAppendix30B_A4_Uplink.gResult(res, 14000)
        Dim vars As Dictionary(Of String, String) = g.ReportVariables()
        Assert.Equal(15.0F, g.Degradation, 2)
        Assert.Equal(15.0, CDbl(vars("DEGRADATIONFULL")), 2)
        Assert.Equal(30.0, CDbl(vars("REFERENCECI")), 2)
    End Sub

    <Fact>
    Public Sub PFDDownlinkLimits_Appendix30Annex1Case6aFloor_AndArticle21_16Case2Longitudes()
        Dim group = Function(sngPosition As Single)
                        Dim notice As New cNoticeData With {.OrbitalPosition = sngPosition}
                        Dim beam As New cBeamData, grp As New cGroupData
                        notice.AddBeam(beam) : beam.AddGroup(grp)
                        Return grp
                    End Function

        ' Case 6a: below 0.054° of separation the limit is the floor of -186.5, where the log curve meets it.
        ' 10° and 10.12°, each with the default 0.05° tolerances, are 0.02° apart.
        Dim case6a As New PFD_Downlink_Limits.Appendix30Annex1Case6a
        Assert.Equal(-186.5, case6a.PFDLimitInsideReferenceBandwidth(group(10), group(10.12F), Nothing), 2)

        ' Case 2 covers the United States between 125°W and 71°W: Kansas is in its region, Maine (68.5°W) is not.
        If Main.ITU_IDWM Is Nothing Then Main.ITU_IDWM = New ITUAPI.IDWM()
        Dim sa = New PFD_Downlink_Limits.Article21_16Limit2().ApplicableRegion(group(-100), "")
        Assert.True(sa.InsideSA(New PointF(-98, 38)).Value)
        Assert.False(sa.InsideSA(New PointF(-68.5, 45.5)).Value)
    End Sub

    <Fact>
    Public Sub PFDDownlinkLimits_Appendix5Table5_2TwoMasks_TheExceededOneIsTheLimit()
        ' A 2 kHz carrier at the sub-satellite point (90° of arrival), PFD 22 - 162.05 = -140.05 in either reference bandwidth.
        Dim res As New Coordination.PFD_DownlinkGSO.Result With {.satLong = 0, .esLocation = New PointF(0, 0), .sGain = 0, .FiledPower = 22, .NecessaryBandwidth = 2}

        ' Case 5: -152 in 4 kHz is exceeded, -128 in 1 MHz is not.
        Dim case5 As New PFD_Downlink_Limits.Appendix5Table5_2Limit5
        Assert.Equal(-152.0, case5.PFDLimitInsideReferenceBandwidth(Nothing, Nothing, res))
        Assert.Equal(4.0, case5.PFD_ReferenceBandwidth)

        ' Case 2a: -136 in 4 kHz is exceeded, -118 in 1 MHz is not.
        Dim case2a As New PFD_Downlink_Limits.Appendix5Table5_2Limit2a
        Assert.Equal(-136.0, case2a.PFDLimitInsideReferenceBandwidth(Nothing, Nothing, res), 3)
        Assert.Equal(4.0, case2a.PFD_ReferenceBandwidth)
    End Sub
End Class
