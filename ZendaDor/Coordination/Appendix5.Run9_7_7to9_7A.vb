Namespace Coordination
Partial Public Class Appendix5

    ''' <summary>
    ''' Run 9.7.7.
    ''' </summary>
    Private Sub Run9_7_7(ByVal orbSep As Single, ByVal geoAngle As Single, ByVal gOverlap As Frequencies, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData)

        ' The Frequency values below are in hertz as Long, matching the variable names, so
        ' 17300000000L is 17.3 GHz and 275000000000L is 275 GHz.
        Dim f17_3_20_2_27_5_30 As Frequencies
        Dim f18_0_18_3_18_1_18_4 As Frequencies
        Dim f21_4_22_0 As Frequencies
        Dim f17_3_275 As Frequencies
        Dim fOverlap As Frequencies

        f17_3_20_2_27_5_30 = New Frequencies(New List(Of Frequency)({New Frequency(17700000000L, 20200000000L), New Frequency(17300000000L, 20200000000L), New Frequency(27500000000L, 30000000000L)}), True)
        f18_0_18_3_18_1_18_4 = New Frequencies(New List(Of Frequency)({New Frequency(18000000000L, 18300000000L), New Frequency(18100000000L, 18400000000L)}), True)
        f21_4_22_0 = New Frequencies(New List(Of Frequency)({New Frequency(21400000000L, 22000000000L)}), True)
        f17_3_275 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        ' The candidate band is 17.3 to 275 GHz with the three exclusion sets removed in turn. An
        ' overlap at 18.2 GHz (inside 18.0–18.3) or at 21.5 GHz drops out, while one at 24 GHz
        ' remains.
        f17_3_275 = f17_3_275.Except(f17_3_20_2_27_5_30).Except(f18_0_18_3_18_1_18_4).Except(f21_4_22_0)
        ' Only the part of the pair's shared frequencies inside the candidate band counts, and an
        ' empty result ends the check with no event.
        fOverlap = gOverlap.Intersect(f17_3_275)

        If fOverlap.Data.Count > 0 Then
            Dim vsc As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
            Dim isc As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses
            ' The victim and interferer lists hold the same twelve broadcasting-related classes,
            ' and a pair qualifies only if each side has at least one of them.
            Dim fsc As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary, FilingData.ServiceClassData.typClass.Outside_Broadcast, FilingData.ServiceClassData.typClass.Broadcast_Feeder_for_Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.Broadcast_Contribution, FilingData.ServiceClassData.typClass.Satellite_News_Gathering})
            Dim iscAP8 As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary, FilingData.ServiceClassData.typClass.Outside_Broadcast, FilingData.ServiceClassData.typClass.Broadcast_Feeder_for_Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.Broadcast_Contribution, FilingData.ServiceClassData.typClass.Satellite_News_Gathering})
            ' LINQ Intersect keeps each matching class of the group once, in the group's order.
            ' These lists travel into Data9_7 as the classes that triggered the case.
            Dim sharedService As List(Of FilingData.ServiceClassData.typClass) = vsc.Intersect(fsc).ToList
            Dim sharedServiceAP8 As List(Of FilingData.ServiceClassData.typClass) = isc.Intersect(iscAP8).ToList

            If sharedService.Count > 0 AndAlso sharedServiceAP8.Count > 0 Then
                ' A separation of 8 or less raises the arc event with the flag False, while
                ' anything above, such as 8.5, goes to RunAppendix8 with the flag True. Each
                ' branch is gated by its own Include option, so a disabled option drops the case
                ' without any event.
                If orbSep <= 8 Then
                    If Include9_7_Arc Then
                        OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("7", False, fOverlap, sharedService, sharedServiceAP8)))
                    End If
                Else
                    If Include9_7_Optional Then
                        RunAppendix8(New Data9_7("7", True, fOverlap, sharedService, sharedServiceAP8), vGroup, iGroup, geoAngle, fOverlap)
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Checks 9.7.8 over 17.3–275 GHz less 17.3–17.8 and 21.4–22.0 GHz, for pairs where neither
    ''' notice belongs to a plan. When Include9_7 is set, it goes on to the 9.7.9 service-class
    ''' tests, reusing the same overlap and shared classes.
    ''' </summary>
    Private Sub Run9_7_8(ByVal orbSep As Single, ByVal geoAngle As Single, ByVal gOverlap As Frequencies, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData)

        Dim f17_3_17_7 As Frequencies
        Dim f17_7_17_8 As Frequencies
        Dim f21_4_22_0 As Frequencies
        Dim f17_3_275 As Frequencies
        Dim fOverlap As Frequencies

        f17_3_17_7 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 17700000000L)}), True)
        f17_7_17_8 = New Frequencies(New List(Of Frequency)({New Frequency(17700000000L, 17800000000L)}), True)
        f21_4_22_0 = New Frequencies(New List(Of Frequency)({New Frequency(21400000000L, 22000000000L)}), True)
        f17_3_275 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        ' Removing 17.3–17.7 and 17.7–17.8 leaves everything from 17.8 GHz up except 21.4–22.0. An
        ' overlap at 17.5 GHz therefore yields an empty fOverlap and skips both the 9.7.8 and the
        ' 9.7.9 parts below.
        f17_3_275 = f17_3_275.Except(f17_3_17_7).Except(f17_7_17_8).Except(f21_4_22_0)
        fOverlap = gOverlap.Intersect(f17_3_275)

        If fOverlap.Data.Count > 0 Then
            ' Both notices, reached through each group's Parent.Parent, must have PlanID None;
            ' otherwise neither the 9.7.8 part nor the 9.7.9 part runs.
            If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then

                Dim vsc As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim isc As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses
                ' fsc and fsc2 hold the same seven classes: Broadcasting, Digital_Audio_Broadcast,
                ' Fixed and four feeder or auxiliary classes.
                Dim fsc As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Digital_Audio_Broadcast, FilingData.ServiceClassData.typClass.Fixed, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary})
                Dim fsc2 As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Digital_Audio_Broadcast, FilingData.ServiceClassData.typClass.Fixed, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary})
                Dim sharedService As List(Of FilingData.ServiceClassData.typClass) = vsc.Intersect(fsc).ToList
                Dim sharedService2 As List(Of FilingData.ServiceClassData.typClass) = isc.Intersect(fsc2).ToList

                If sharedService.Count > 0 AndAlso sharedService2.Count > 0 Then
                    ' Each side's shared classes lose Broadcasting and the four feeder/auxiliary
                    ' classes, and the case proceeds if either side keeps something, which can
                    ' only be Digital_Audio_Broadcast or Fixed. With victim {Broadcasting, Fixed},
                    ' {Fixed} is left and the case proceeds. With both sides {Broadcasting},
                    ' nothing is left and the 9.7.8 result is skipped.
                    If sharedService.Except({FilingData.ServiceClassData.typClass.Broadcasting}).Except({FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary}).Count <> 0 OrElse sharedService2.Except({FilingData.ServiceClassData.typClass.Broadcasting}).Except({FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary}).Count <> 0 Then
                        ' The split is the same arc event versus Appendix8 as in Run9_7_7, but at
                        ' a separation threshold of 16 instead of 8.
                        If orbSep <= 16 Then
                            If Include9_7_Arc Then
                                OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("8", False, fOverlap, sharedService, sharedService2)))
                            End If
                        Else
                            If Include9_7_Optional Then
                                RunAppendix8(New Data9_7("8", True, fOverlap, sharedService, sharedService2), vGroup, iGroup, geoAngle, fOverlap)
                            End If
                        End If
                    End If
                End If

                ' This block depends only on the band and plan checks above, not on whether the
                ' 9.7.8 class test passed, so sharedService and sharedService2 may be empty here.
                If Include9_7 Then
                    'Run 9.7.9
                    Dim f18_0_18_3_18_1_18_4 As New Frequencies(New List(Of Frequency)({New Frequency(18000000000L, 18300000000L), New Frequency(18100000000L, 18400000000L)}), True)
                    Dim vscMet As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Metereological, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary})
                    Dim iscMet As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Metereological, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary})

                    ' Continues unless the whole raw gOverlap lies within 18.0–18.4 GHz and both
                    ' groups use only the listed meteorological and broadcasting classes; one
                    ' frequency or class outside those lists is enough. The Appendix8 calls below
                    ' still pass fOverlap from the 9.7.8 band, not gOverlap.
                    If gOverlap.Except(f18_0_18_3_18_1_18_4).Data.Count > 0 OrElse vsc.Except(vscMet).Count > 0 OrElse isc.Except(iscMet).Count > 0 Then

                        Dim f19_7_20_2_29_5_30 As New Frequencies(New List(Of Frequency)({New Frequency(19700000000L, 20200000000L), New Frequency(29500000000L, 30000000000L)}), True)
                        Dim vsc2 As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary, FilingData.ServiceClassData.typClass.Outside_Broadcast, FilingData.ServiceClassData.typClass.Broadcast_Feeder_for_Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.Broadcast_Contribution, FilingData.ServiceClassData.typClass.Satellite_News_Gathering})
                        Dim isc2 As New List(Of FilingData.ServiceClassData.typClass)({FilingData.ServiceClassData.typClass.Broadcasting, FilingData.ServiceClassData.typClass.Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcasting_Satellite_Feeder_Links_for_Sound_Broadcasting, FilingData.ServiceClassData.typClass.Ancillary_Broadcast_Feeder_Links, FilingData.ServiceClassData.typClass.Broadcast_Auxiliary, FilingData.ServiceClassData.typClass.Outside_Broadcast, FilingData.ServiceClassData.typClass.Broadcast_Feeder_for_Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.Digital_Broadcast_Service, FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.Broadcast_Contribution, FilingData.ServiceClassData.typClass.Satellite_News_Gathering})

                        ' A second exemption of the same form: it stops only when gOverlap lies
                        ' inside 19.7–20.2 and 29.5–30.0 GHz and both groups stay within the
                        ' twelve broadcasting classes.
                        If gOverlap.Except(f19_7_20_2_29_5_30).Data.Count > 0 OrElse vsc.Except(vsc2).Count > 0 OrElse isc.Except(isc2).Count > 0 Then

                            ' Interferer classes not already in sharedService2 go to Appendix8
                            ' against all victim classes. With isc {Fixed, BSS_TV}, BSS_TV is
                            ' outside fsc2, so sharedService2 is {Fixed} and only {BSS_TV} is
                            ' passed.
                            If isc.Except(sharedService2).Count > 0 Then
                                If Include9_7_AP8 Then
                                    RunAppendix8(New Data9_7("9", False, fOverlap, vsc, isc.Except(sharedService2).ToList), vGroup, iGroup, geoAngle, fOverlap)
                                End If
                            End If

                            ' This mirrors the previous step on the victim side. Both calls can
                            ' run for one pair, giving two Appendix8 runs tagged 9 with the flag
                            ' False.
                            If vsc.Except(sharedService).Count > 0 Then
                                If Include9_7_AP8 Then
                                    RunAppendix8(New Data9_7("9", False, fOverlap, vsc.Except(sharedService).ToList, isc), vGroup, iGroup, geoAngle, fOverlap)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only WRC12 selects the WRC12 band table. WRC15, WRC19 and any other value all fall through
    ''' to the WRC15 routine.
    ''' </summary>
    Private Sub Run9_7_9(ByVal orbSep As Single, ByVal geoAngle As Single, ByVal gOverlap As Frequencies, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData)
        Select Case ApplicableWRCRules(iGroup)
            Case WRCRules.WRC12
                Run9_7_9_WRC12(orbSep, geoAngle, gOverlap, vGroup, iGroup)
            Case Else
                Run9_7_9_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)
        End Select

    End Sub
    ''' <summary>
    ''' Hands to Appendix8 whatever part of the pair's overlap lies outside every band listed below,
    ''' using the WRC12 band table and both groups' full class lists.
    ''' </summary>
    Private Sub Run9_7_9_WRC12(ByVal orbSep As Single, ByVal geoAngle As Single, ByVal gOverlap As Frequencies, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData)
        Dim f3_4_4_2 As Frequencies
        Dim f10_950_11_200 As Frequencies
        Dim f17_7_20_2_17_3_20_2_27_5_30 As Frequencies
        Dim f17_3_17_7 As Frequencies
        Dim f17_7_17_8 As Frequencies
        Dim f18_0_18_300_18_1_18_4 As Frequencies
        Dim f21_4_22_0 As Frequencies
        Dim f17_3_275_1 As Frequencies
        Dim f17_3_275_2 As Frequencies
        Dim f17_3_275_3 As Frequencies
        Dim fExactOverlap As Frequencies
        Dim fOverlap As Frequencies

        f3_4_4_2 = New Frequencies(New List(Of Frequency)({New Frequency(3400000000L, 4200000000L), New Frequency(5725000000L, 5850000000L), New Frequency(5850000000L, 6725000000L), New Frequency(7025000000L, 7075000000L)}), True)
        f10_950_11_200 = New Frequencies(New List(Of Frequency)({New Frequency(10950000000L, 11200000000L), New Frequency(11450000000L, 11700000000L), New Frequency(11700000000L, 12200000000L), New Frequency(12200000000L, 12500000000L), New Frequency(12500000000L, 12750000000L), New Frequency(13750000000L, 14500000000L)}), True)
        f17_7_20_2_17_3_20_2_27_5_30 = New Frequencies(New List(Of Frequency)({New Frequency(17700000000L, 20200000000L), New Frequency(17300000000L, 20200000000L), New Frequency(27500000000L, 30000000000L)}), True)
        f17_3_17_7 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 17700000000L)}), True)
        f17_7_17_8 = New Frequencies(New List(Of Frequency)({New Frequency(17700000000L, 17800000000L)}), True)
        f18_0_18_300_18_1_18_4 = New Frequencies(New List(Of Frequency)({New Frequency(18000000000L, 18300000000L), New Frequency(18100000000L, 18400000000L)}), True)
        f21_4_22_0 = New Frequencies(New List(Of Frequency)({New Frequency(21400000000L, 22000000000L)}), True)
        f17_3_275_1 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        f17_3_275_2 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        f17_3_275_3 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        ' Subtracting the full 17.3–275 GHz range leaves only frequencies below 17.3 GHz that are
        ' outside the listed lower bands. An overlap of 12.75–13.25 GHz survives every subtraction
        ' and reaches Appendix8, while 11.0 GHz is removed by the 10.95–11.2 entry.
        fExactOverlap = gOverlap.Except(f3_4_4_2).Except(f10_950_11_200).Except(f17_7_20_2_17_3_20_2_27_5_30).Except(f17_3_17_7).Except(f17_7_17_8).Except(f18_0_18_300_18_1_18_4).Except(f21_4_22_0).Except(f17_3_275_1).Except(f17_3_275_2)
        fOverlap = fExactOverlap

        ' An empty remainder means no 9.7.9 case. Otherwise Appendix8 receives both groups'
        ' complete service-class lists, not only the shared classes.
        If fOverlap.Data.Count > 0 Then
            If Include9_7_AP8 Then
                RunAppendix8(New Data9_7("9", False, fOverlap, vGroup.ServiceClasses, iGroup.ServiceClasses), vGroup, iGroup, geoAngle, fOverlap)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works the same way as Run9_7_9_WRC12 but with a wider band table, so a smaller remainder can
    ''' reach Appendix8.
    ''' </summary>
    Private Sub Run9_7_9_WRC15(ByVal orbSep As Single, ByVal geoAngle As Single, ByVal gOverlap As Frequencies, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData)

        Dim f3_4_4_2 As Frequencies
        Dim f10_950_11_200 As Frequencies
        Dim f17_7_20_2_17_3_20_2_27_5_30 As Frequencies
        Dim f17_3_17_7 As Frequencies
        Dim f17_7_17_8 As Frequencies
        Dim f18_0_18_300_18_1_18_4 As Frequencies
        Dim f21_4_22_0 As Frequencies
        Dim f17_3_275_1 As Frequencies
        Dim f17_3_275_2 As Frequencies
        Dim f17_3_275_3 As Frequencies
        Dim fExactOverlap As Frequencies
        Dim fOverlap As Frequencies

        'WRC15 modification to net in 9.7.9
        f3_4_4_2 = New Frequencies(New List(Of Frequency)({New Frequency(3400000000L, 4200000000L), New Frequency(5725000000L, 5850000000L), New Frequency(5850000000L, 6725000000L), New Frequency(7025000000L, 7075000000L)}), True)
        ' Compared with the WRC12 table, this list extends 13.75–14.5 to 14.8 GHz and adds
        ' 13.4–13.65 GHz. An overlap at 14.6 GHz reaches Appendix8 under WRC12 but is removed
        ' here.
        f10_950_11_200 = New Frequencies(New List(Of Frequency)({New Frequency(10950000000L, 11200000000L), New Frequency(11450000000L, 11700000000L), New Frequency(11700000000L, 12200000000L), New Frequency(12200000000L, 12500000000L), New Frequency(12500000000L, 12750000000L), New Frequency(13750000000L, 14800000000L), New Frequency(13400000000L, 13650000000L)}), True)
        f17_7_20_2_17_3_20_2_27_5_30 = New Frequencies(New List(Of Frequency)({New Frequency(17700000000L, 20200000000L), New Frequency(17300000000L, 20200000000L), New Frequency(27500000000L, 30000000000L)}), True)
        f17_3_17_7 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 17700000000L)}), True)
        f17_7_17_8 = New Frequencies(New List(Of Frequency)({New Frequency(17700000000L, 17800000000L)}), True)
        f18_0_18_300_18_1_18_4 = New Frequencies(New List(Of Frequency)({New Frequency(18000000000L, 18300000000L), New Frequency(18100000000L, 18400000000L)}), True)
        f21_4_22_0 = New Frequencies(New List(Of Frequency)({New Frequency(21400000000L, 22000000000L)}), True)
        f17_3_275_1 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        f17_3_275_2 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        f17_3_275_3 = New Frequencies(New List(Of Frequency)({New Frequency(17300000000L, 275000000000L)}), True)
        fExactOverlap = gOverlap.Except(f3_4_4_2).Except(f10_950_11_200).Except(f17_7_20_2_17_3_20_2_27_5_30).Except(f17_3_17_7).Except(f17_7_17_8).Except(f18_0_18_300_18_1_18_4).Except(f21_4_22_0).Except(f17_3_275_1).Except(f17_3_275_2)
        fOverlap = fExactOverlap

        If fOverlap.Data.Count > 0 Then
            If Include9_7_AP8 Then
                RunAppendix8(New Data9_7("9", False, fOverlap, vGroup.ServiceClasses, iGroup.ServiceClasses), vGroup, iGroup, geoAngle, fOverlap)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Analyse the resolution 554 data block.
    ''' </summary>
    Private Function Resolution554(ByVal geoAngle As Single, ByVal vGroup As Data.cGroupData, ByVal iGroup As Data.cGroupData) As Res554Data
        ' Returns the first failing grid point and rule as Res554Data. It returns Nothing when no
        ' rule fails, when the grid is missing or empty, or when the interferer beam has no gain,
        ' raising a warning only in that last case.
        If iGroup.Parent.Gain.HasValue Then
            Dim int_gain = iGroup.Parent.Gain.Value

            ' The grid comes from the victim beam and group and the interferer beam, and each
            ' grid(k) has its matching gain(k) at the same index.
            Dim esgrid = Retrieve_ESGrid(vGroup.Parent, vGroup, iGroup.Parent, False)

            If esgrid IsNot Nothing AndAlso esgrid.grid.Count > 0 Then

                ' A fresh limit list is built on each call, and every rule in it is tried at every
                ' point for every usable emission.
                Dim rules As New ZendaDor.PFD_Downlink_Limits.Resolution553_554LimitList

                For Each Interferer_Emission In iGroup.Emissions

                    ' An emission missing power, PSD or necessary bandwidth is skipped with a
                    ' warning, and the loop moves on to the next emission.
                    If Interferer_Emission.MaxPower.HasValue Then
                        If Interferer_Emission.MaxPSD.HasValue Then
                            If Interferer_Emission.NecessaryBandwidth.HasValue Then

                                For k = 0 To esgrid.grid.Count - 1
                                    Dim point = esgrid.grid(k)

                                    ' The gain passed is the interferer beam's maximum gain plus
                                    ' the point's grid gain, so a beam gain of 30 and a point gain
                                    ' of -3 give 27. The interferer notice's orbital position is
                                    ' read with .Value here.
                                    Dim curPFD As New PFD_DownlinkGSO.Result(point, iGroup.Parent.Parent.OrbitalPosition.Value, int_gain + esgrid.gain(k), Interferer_Emission.MaxPower.Value, Interferer_Emission.MaxPSD.Value, Interferer_Emission.NecessaryBandwidth.Value)

                                    For Each rule In rules

                                        ' A rule counts only when it applies to the group pair,
                                        ' fails on this PFD, and then also applies to the point
                                        ' and to the PFD. The first such combination ends the
                                        ' whole search, so later emissions, points and rules are
                                        ' never examined.
                                        If rule.CanApply(vGroup, iGroup, "") Then
                                            If rule.Pass(vGroup, iGroup, curPFD) = False Then

                                                If rule.CanApply(vGroup, iGroup, point, "") Then

                                                    If rule.CanApply(vGroup, iGroup, curPFD, "") Then
                                                        Return New Res554Data(vGroup, point, Interferer_Emission, curPFD, rule)
                                                    End If

                                                End If

                                            End If
                                        End If

                                        ' Cancellation is checked once per rule per point, so a
                                        ' long grid can be stopped between rules, and the token's
                                        ' exception propagates to the caller.
                                        ct.ThrowIfCancellationRequested()

                                    Next
                                Next k

                            Else
                                OnWarningOccurred(New InterfaceDataEventArgs(Interferer_Emission, "Interferer emission has no necessary bandwidth, so case ignoreed."))
                            End If
                        Else
                            OnWarningOccurred(New InterfaceDataEventArgs(Interferer_Emission, "Interferer emission has no maximum PSD, so case ignoreed."))
                        End If
                    Else
                        OnWarningOccurred(New InterfaceDataEventArgs(Interferer_Emission, "Interferer emission has no maximum power, so case ignoreed."))
                    End If
                Next

            End If
        Else
            OnWarningOccurred(New InterfaceDataEventArgs(iGroup.Parent, "Interferer beam has no maximum gain, so case ignoreed."))
        End If

        ' Reached when nothing failed or data was missing, so callers must treat Nothing as no
        ' Resolution 554 case.
        Return Nothing
    End Function

    ''' <summary>
    ''' The date-based choice applies only when UseWRCRules is WRC12. A receipt date before the
    ''' first cutoff keeps WRC12, one before the second cutoff gives WRC15, and a later date or no
    ''' date at all gives WRC19. Any other configured value is returned unchanged.
    ''' </summary>
    Private Function ApplicableWRCRules(ByVal iGroup As Data.cGroupData) As WRCRules
        Dim dtReceipt As New DateTime(2017, 1, 1)
        Dim dtReceipt2 As New DateTime(2019, 1, 1)

        If UseWRCRules = WRCRules.WRC12 Then
            If iGroup.RegulatoryDateReceipt.HasValue AndAlso iGroup.RegulatoryDateReceipt.Value < dtReceipt Then
                Return WRCRules.WRC12
            ElseIf iGroup.RegulatoryDateReceipt.HasValue AndAlso iGroup.RegulatoryDateReceipt.Value < dtReceipt2 Then
                Return WRCRules.WRC15
            Else
                Return WRCRules.WRC19
            End If
        Else
            Return UseWRCRules
        End If

    End Function
    ''' <summary>
    ''' Runs only for a NonGeo victim notice against a SpecificES interferer notice; any other type
    ''' combination returns without an event.
    ''' </summary>
    Public Sub Run9_7A(ByVal vNotice As Data.cNoticeData, ByVal iNotice As Data.cNoticeData)

        If vNotice.NoticeType = FilingData.NoticeData.typNoticeType.NonGeo AndAlso iNotice.NoticeType = FilingData.NoticeData.typNoticeType.SpecificES Then

            ' Only 10.7–12.75, 17.8–18.6 and 19.7–20.2 GHz are considered, so an overlap at 15 GHz
            ' never raises an event even when both groups share it.
            Dim fConsidered As New Frequencies(New List(Of Frequency)({New Frequency(10700000000L, 11700000000L), New Frequency(11700000000L, 12200000000L), New Frequency(12200000000L, 12750000000L), New Frequency(17800000000L, 18600000000L), New Frequency(19700000000L, 20200000000L)}), True)

            For Each vBeam In vNotice.Beams
                For Each iBeam In iNotice.Beams
                    ' Beam-level overlap only prefilters the beam pair, and the exact overlap is
                    ' computed per group pair further down.
                    If vBeam.ToFrequencies.IsOverlap(iBeam.ToFrequencies) Then
                        'Victim Downlink overlap.
                        For Each vGroup In vBeam.Groups
                            ' A victim group must be subject to coordination, conform with the RR
                            ' when UseVictimConformityWithRR is set, and not be secondary. A
                            ' failing group skips all interferer groups of this beam.
                            If FilingData.GroupData.IsSubjectToCoordination(vGroup.FindingsRemark) Then
                                If Not UseVictimConformityWithRR OrElse CommonRoutines.ConformsWithRR(vGroup) Then
                                    If Not FilingData.GroupData.IsSecondaryService(vGroup.FindingsRemark) Then
                                        For Each iGroup In iBeam.Groups
                                            If FilingData.GroupData.IsSubjectToCoordination(iGroup.FindingsRemark) Then
                                                If Not UseInterfererConformityWithRR OrElse CommonRoutines.ConformsWithRR(iGroup) Then
                                                    ' With UsePriority off, priority is not checked;
                                                    ' with it on, HasPriority(vGroup, iGroup) must hold
                                                    ' for the pair.
                                                    If Not UsePriority OrElse CommonRoutines.HasPriority(vGroup, iGroup) Then
                                                        ' The pair overlap is both groups' frequencies
                                                        ' intersected with each other and then with the
                                                        ' considered bands.
                                                        Dim pOverlap As Frequencies = vGroup.Freq.Intersect(iGroup.Freq).Intersect(fConsidered)

                                                        If pOverlap.Data.Count > 0 Then

                                                            ' The event also needs Include9_7A and a pass from
                                                            ' Pass9_7ABThreshold on the pair overlap and
                                                            ' interferer group, so each group pair raises at
                                                            ' most one event per beam pair.
                                                            If Include9_7A AndAlso Pass9_7ABThreshold(pOverlap, iGroup) Then
                                                                OnNo9_7A(New Group2ResultEventArgs(vGroup, iGroup, pOverlap))
                                                            End If

                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' Cancellation is checked after each interferer group
                                            ' that is reached, and again after each interferer
                                            ' beam, including beams that did not overlap.
                                            ct.ThrowIfCancellationRequested()

                                        Next
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ct.ThrowIfCancellationRequested()
                Next
            Next

        End If
    End Sub

End Class
End Namespace
