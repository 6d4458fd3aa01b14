' Decides, for one pair of satellite groups, which 9.7 sub-cases apply and reports each one found.
' Each Run9_7_* method first intersects the pair's frequency overlap with fixed ranges, and only
' if something remains does it check each group's service classes against a permitted list for the
' v side and one for the i side. When both sides match, orbital separation picks the path: at or
' below a limit (8, or 16 for case "8") it raises OnNo9_7_Arc if Include9_7_Arc is set, and above
' it it calls RunAppendix8 if Include9_7_Optional is set. Run9_7_6bis works differently: it asks
' Resolution554 and reports through OnNo9_7_Res554. The methods share no state except these
' class-level switches and handlers.
Imports ZendaDor.ITU
Imports ZendaDor.OrbitalPosition
Imports ZendaDor.Objects
Imports ZendaDor.Coordination.ZoneCoordination

Namespace Coordination

    Partial Public Class Appendix5

        ''' <summary>
        ''' Case "3" under the WRC15 ranges. orbSep chooses between the arc event and Appendix 8,
        ''' and geoAngle is only passed on to RunAppendix8.
        ''' </summary>
        Private Sub Run9_7_3_WRC15(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)

            'Applies Appendix 7 From RR Appendix 6 section 9.7 for BSS and FS sharing

            Dim RCM3 As New Frequencies(New List(Of Frequency) From {New Frequency(17700000000L, 20200000000L), New Frequency(17300000000L, 20200000000L), New Frequency(27500000000L, 30000000000L)}, True, 0L)
            ' cm is gOverlap intersected with the three ranges. The same frequency set is stored
            ' in every Data9_7 built below and is also passed to RunAppendix8 as a separate
            ' argument.
            Dim cm As Frequencies = gOverlap.Intersect(RCM3)

            ' An empty cm means nothing falls in these ranges, so no service test is made and no
            ' event is raised.
            If cm.Data.Count > 0 Then
                Dim COMPUTE_3V As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim COMPUTE_3I As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                ' Both sides accept the same five classes, so FSS on one side and a
                ' space-operation class on the other is enough to match.
                Dim PERMIT_03V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_03I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_3V.Intersect(PERMIT_03V).ToList
                ' Enumerable.Intersect returns the distinct group classes that are in the
                ' permitted list, in the group's order. For example, vGroup {FSS, MSS, FSS} gives
                ' {FSS}. A Nothing ServiceClasses list makes it throw ArgumentNullException.
                Dim scVar2 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_3I.Intersect(PERMIT_03I).ToList

                ' Both sides must keep at least one permitted class. If either list is empty, the
                ' pair is not reported for this case.
                If scVar1.Count > 0 AndAlso scVar2.Count > 0 Then 'found an intersection
                    ' The limit is inclusive: orbSep 8 takes the arc branch and 8.5 takes the
                    ' Appendix 8 branch. When Include9_7_Arc is off, a pair at or below 8 produces
                    ' nothing, because it does not fall through to Appendix 8.
                    If orbSep <= 8 Then ',ARC will not autmatically go to 1A unless called by 9.17
                        If Include9_7_Arc Then
                            ' The False flag in Data9_7 marks an arc result. The Appendix 8 branch
                            ' builds the same record with True.
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("3", False, cm, scVar1, scVar2)))
                            Return
                        End If
                    Else
                        If Include9_7_Optional Then
                            ' RunAppendix8 gets the same case label and class lists, plus geoAngle
                            ' and cm. What it decides is left to that method.
                            RunAppendix8(New Data9_7("3", True, cm, scVar1, scVar2), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Same test and case label "3" as Run9_7_3_WRC15, but the ranges stop at 19700000000 and
        ''' 29500000000 instead of 20200000000 and 30000000000. The upper pieces up to those ends
        ''' are the ranges of Run9_7_3bis.
        ''' </summary>
        Private Sub Run9_7_3_WRC19(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)

            'Applies Appendix 7 From RR Appendix 6 section 9.7 for BSS and FS sharing

            Dim RCM3 As New Frequencies(New List(Of Frequency) From {New Frequency(17700000000L, 19700000000L), New Frequency(17300000000L, 19700000000L), New Frequency(27500000000L, 29500000000L)}, True, 0L)
            ' Only the range list differs from the WRC15 method. A gOverlap lying wholly between
            ' 19700000000 and 20200000000 matches WRC15 case "3" but leaves cm empty here.
            Dim cm As Frequencies = gOverlap.Intersect(RCM3)

            If cm.Data.Count > 0 Then
                Dim COMPUTE_3V As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim COMPUTE_3I As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                Dim PERMIT_03V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_03I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_3V.Intersect(PERMIT_03V).ToList
                Dim scVar2 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_3I.Intersect(PERMIT_03I).ToList

                If scVar1.Count > 0 AndAlso scVar2.Count > 0 Then 'found an intersection
                    ' Example with both switches on: orbSep 3 raises the arc event labelled "3",
                    ' while orbSep 12 calls RunAppendix8 instead.
                    If orbSep <= 8 Then ',ARC will not autmatically go to 1A unless called by 9.17
                        If Include9_7_Arc Then
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("3", False, cm, scVar1, scVar2)))
                            Return
                        End If
                    Else
                        If Include9_7_Optional Then
                            RunAppendix8(New Data9_7("3", True, cm, scVar1, scVar2), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "3bis" covers the upper pieces left out of the WRC19 case "3" ranges, and it also
        ''' admits mobile-satellite classes on both sides.
        ''' </summary>
        Private Sub Run9_7_3bis(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)

            'Applies Appendix 7 From RR Appendix 6 section 9.7 for BSS and FS sharing

            Dim RCM3bis As New Frequencies(New List(Of Frequency) From {New Frequency(19700000000L, 20200000000L), New Frequency(19700000000L, 20200000000L), New Frequency(29500000000L, 30000000000L)}, True, 0L)
            ' The first two ranges are identical, so the set covers two bands: 19700000000 to
            ' 20200000000 and 29500000000 to 30000000000.
            Dim cm As Frequencies = gOverlap.Intersect(RCM3bis)

            If cm.Data.Count > 0 Then
                Dim COMPUTE_3V As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim COMPUTE_3I As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                ' Compared with case "3", the six MSS classes are added on both sides. A vGroup of
                ' {MSS_Land} with an iGroup of {FSS} therefore matches here but not in case "3".
                Dim PERMIT_03V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_03I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.MSS, FilingData.ServiceClassData.typClass.MSS_Aeronautical, FilingData.ServiceClassData.typClass.MSS_Aeronautical_OR, FilingData.ServiceClassData.typClass.MSS_Aeronautical_R, FilingData.ServiceClassData.typClass.MSS_Land, FilingData.ServiceClassData.typClass.MSS_Maritime, FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_3V.Intersect(PERMIT_03V).ToList
                Dim scVar2 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_3I.Intersect(PERMIT_03I).ToList

                If scVar1.Count > 0 AndAlso scVar2.Count > 0 Then  'found an intersection
                    If orbSep <= 8 Then ',ARC will not autmatically go to 1A unless called by 9.17
                        If Include9_7_Arc Then
                            ' The label "3bis" keeps these findings apart from any case "3" record
                            ' for the same pair.
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("3bis", False, cm, scVar1, scVar2)))
                            Return
                        End If
                    Else
                        If Include9_7_Optional Then
                            ' Appendix 8 receives the cm computed from the 3bis ranges, not the
                            ' wider overlap.
                            RunAppendix8(New Data9_7("3bis", True, cm, scVar1, scVar2), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "4" in 17300000000 to 17700000000 depends on direction: broadcasting on one side
        ''' must face fixed-satellite on the other. It tries BSS on vGroup first and BSS on iGroup
        ''' second. A separate case "8" check, for BSS on both sides, follows in the same method and
        ''' uses the same cm.
        ''' </summary>
        Private Sub Run9_7_4(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)

            'Applies Appendix 7 From RR Appendix 6 section 9.7 for BSS and FS sharing

            Dim RCM4bis As New Frequencies(New List(Of Frequency) From {New Frequency(17300000000L, 17700000000L)}, True, 0L)
            Dim cm As Frequencies = gOverlap.Intersect(RCM4bis)

            If cm.Data.Count > 0 Then
                Dim COMPUTE_4V As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim COMPUTE_4I As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                ' First orientation: vGroup may have broadcasting or space-operation classes, and
                ' iGroup fixed-satellite or space-operation classes. vGroup {BSS_TV} with iGroup
                ' {FSS} gives scVar1 {BSS_TV} and scVar2 {FSS}.
                Dim PERMIT_04V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_04I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_4V.Intersect(PERMIT_04V).ToList
                Dim scVar2 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_4I.Intersect(PERMIT_04I).ToList

                ' Mirror orientation with the v and i lists swapped. vGroup {FSS} with iGroup
                ' {BSS_Sound} leaves scVar1 empty above but matches here.
                Dim PERMIT_04variant_V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_04variant_I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1_variant As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_4V.Intersect(PERMIT_04variant_V).ToList
                Dim scVar2_variant As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_4I.Intersect(PERMIT_04variant_I).ToList

                ' The mirror test runs only when the first one fails. Space-operation classes
                ' appear in all four lists, so two groups holding only space-operation classes
                ' always match the first test and are reported with the first-orientation lists.
                If scVar1.Count > 0 AndAlso scVar2.Count > 0 Then  'found an intersection
                    If orbSep <= 8 Then ',ARC will not autmatically go to 1A unless called by 9.17
                        If Include9_7_Arc Then
                            ' No Return follows this event, so after reporting "4" the method
                            ' still runs the case "8" check below. Both records can be raised for
                            ' one pair.
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("4", False, cm, scVar1, scVar2))) 'Found Potential Non-Conformity "4"
                        End If
                    Else
                        If Include9_7_Optional Then
                            RunAppendix8(New Data9_7("4", True, cm, scVar1, scVar2), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                ElseIf scVar1_variant.Count > 0 AndAlso scVar2_variant.Count > 0 Then
                    ' Same inclusive limit of 8 as the first orientation, but the record carries
                    ' the mirror class lists.
                    If orbSep <= 8 Then ',ARC will not autmatically go to 1A unless called by 9.17
                        If Include9_7_Arc Then
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("4", False, cm, scVar1_variant, scVar2_variant))) 'Found Potential Non-Conformity "4"
                        End If
                    Else
                        If Include9_7_Optional Then
                            RunAppendix8(New Data9_7("4", True, cm, scVar1_variant, scVar2_variant), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                End If

                ' Case "8" needs broadcasting classes on both sides and does not count
                ' space-operation classes.
                Dim PERMIT_08V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV}
                Dim PERMIT_08I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1_08 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_4V.Intersect(PERMIT_08V).ToList
                Dim scVar2_08 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_4I.Intersect(PERMIT_08I).ToList

                ' This check runs whatever the case "4" outcome was.
                If scVar1_08.Count > 0 AndAlso scVar2_08.Count > 0 Then  'found an intersection
                    ' The limit here is a wider inclusive 16. Example: vGroup {BSS_TV}, iGroup
                    ' {BSS_TV, FSS}, orbSep 12, both switches on. Case "4" matches BSS_TV against
                    ' FSS and, since 12 is above 8, calls RunAppendix8. Case "8" then matches
                    ' BSS_TV on both sides and, since 12 is within 16, raises the arc event.
                    If orbSep <= 16 Then ',ARC will not autmatically go to 1A unless called by 9.17
                        If Include9_7_Arc Then
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("8", False, cm, scVar1_08, scVar2_08))) 'Found Potential Non-Conformity "8"
                            Return
                        End If
                    Else
                        If Include9_7_Optional Then
                            ' Only separations above 16 reach Appendix 8 for case "8".
                            RunAppendix8(New Data9_7("8", True, cm, scVar1_08, scVar2_08), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "5" in 17700000000 to 17800000000 also depends on direction. It first tries
        ''' broadcasting or space-operation classes on vGroup against fixed-satellite or
        ''' space-operation classes on iGroup, then tries the mirror.
        ''' </summary>
        Private Sub Run9_7_5(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)

            'Applies Appendix 7 From RR Appendix 6 section 9.7 for BSS and FS sharing

            Dim RCM5 As New Frequencies(New List(Of Frequency) From {New Frequency(17700000000L, 17800000000L)}, True, 0L)
            Dim cm As Frequencies = gOverlap.Intersect(RCM5)

            If cm.Data.Count > 0 Then
                Dim COMPUTE_5V As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim COMPUTE_5I As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                'these represent service classes for "Computed" values without testing orbital separation. Orbsep is <= 8
                Dim PERMIT_05V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_05I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_5V.Intersect(PERMIT_05V).ToList
                Dim scVar2 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_5I.Intersect(PERMIT_05I).ToList

                'these represent 9.7 application values assuming Orb Sep <= 8
                'more strict due to equality in 9.7.5
                Dim PERMIT_05V_9_7 As New List(Of FilingData.ServiceClassData.typClass)
                ' Mirror of the lists above: FSS is now on vGroup and broadcasting on iGroup, with
                ' space-operation classes on both sides.
                PERMIT_05V_9_7.Add(FilingData.ServiceClassData.typClass.FSS)
                PERMIT_05V_9_7.Add(FilingData.ServiceClassData.typClass.SpaceOperations)
                PERMIT_05V_9_7.Add(FilingData.ServiceClassData.typClass.Space_Telecommand)
                PERMIT_05V_9_7.Add(FilingData.ServiceClassData.typClass.Space_Telemetry)
                PERMIT_05V_9_7.Add(FilingData.ServiceClassData.typClass.Space_Tracking)

                Dim PERMIT_05I_9_7 As New List(Of FilingData.ServiceClassData.typClass)
                PERMIT_05I_9_7.Add(FilingData.ServiceClassData.typClass.BSS_Sound)
                PERMIT_05I_9_7.Add(FilingData.ServiceClassData.typClass.BSS_TV)
                PERMIT_05I_9_7.Add(FilingData.ServiceClassData.typClass.SpaceOperations)
                PERMIT_05I_9_7.Add(FilingData.ServiceClassData.typClass.Space_Telecommand)
                PERMIT_05I_9_7.Add(FilingData.ServiceClassData.typClass.Space_Telemetry)
                PERMIT_05I_9_7.Add(FilingData.ServiceClassData.typClass.Space_Tracking)

                ' These are used only when the first orientation finds nothing. For example,
                ' vGroup {FSS} with iGroup {BSS_TV} leaves scVar1 empty above but matches here.
                Dim scVar1_9_7 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_5V.Intersect(PERMIT_05V_9_7).ToList
                Dim scVar2_9_7 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_5I.Intersect(PERMIT_05I_9_7).ToList

                ' Because the two orientations form an If/ElseIf chain, a call produces at most
                ' one case "5" record.
                If scVar1.Count > 0 AndAlso scVar2.Count > 0 Then 'found an intersection
                    If orbSep <= 8 Then 'found in error. This section is the "stricter" or limiting case,
                        'If this intersection occurs at orb_sep <=8, this is the intended section, which triggers Appendix 8
                        If Include9_7_Arc Then
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("5", False, cm, scVar1, scVar2))) 'Found Potential Non-Conformity "5"
                            Return
                        End If
                    Else
                        If Include9_7_Optional Then
                            RunAppendix8(New Data9_7("5", True, cm, scVar1, scVar2), vGroup, iGroup, geoAngle, cm)
                            Return
                        End If
                    End If
                ElseIf scVar1_9_7.Count > 0 AndAlso scVar2_9_7.Count > 0 Then
                    ' Same inclusive limit of 8 as the first orientation, applied to the mirror
                    ' lists.
                    If orbSep <= 8 Then 'found in error. This section is the "stricter" or limiting case,
                        If Include9_7_Arc Then
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("5", False, cm, scVar1_9_7, scVar2_9_7))) 'Found Potential Non-Conformity "5"
                            Return
                        End If
                    Else
                        If Include9_7_Optional Then
                            RunAppendix8(New Data9_7("5", True, cm, scVar1_9_7, scVar2_9_7), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "6" admits fixed-satellite, meteorological and space-operation classes on both
        ''' sides.
        ''' </summary>
        Private Sub Run9_7_6(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)

            'Applies Appendix 7 From RR Appendix 6 section 9.7 for BSS and FS sharing

            Dim RCM6 As New Frequencies(New List(Of Frequency) From {New Frequency(18000000000L, 18300000000L), New Frequency(18100000000L, 18400000000L)}, True, 0L)
            ' The two ranges overlap each other between 18100000000 and 18300000000. Together they
            ' span 18000000000 to 18400000000.
            Dim cm As Frequencies = gOverlap.Intersect(RCM6)

            If cm.Data.Count > 0 Then
                Dim COMPUTE_6V As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim COMPUTE_6I As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                ' Both sides accept the same six classes, so vGroup {Metereological} with iGroup
                ' {FSS} matches.
                Dim PERMIT_06V As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.Metereological, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_06I As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.FSS, FilingData.ServiceClassData.typClass.Metereological, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_6V.Intersect(PERMIT_06V).ToList
                Dim scVar2 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_6I.Intersect(PERMIT_06I).ToList

                If scVar1.Count > 0 AndAlso scVar2.Count > 0 Then 'found an intersection
                    ' Example with both switches on: orbSep 8 raises the arc event labelled "6",
                    ' while orbSep 9 calls RunAppendix8.
                    If orbSep <= 8 Then ',ARC will not autmatically go to 1A unless called by 9.17
                        If Include9_7_Arc Then
                            OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("6", False, cm, scVar1, scVar2))) 'Found Potential Non-Conformity "6"
                            Return
                        End If
                    Else
                        If Include9_7_Optional Then
                            RunAppendix8(New Data9_7("6", True, cm, scVar1, scVar2), vGroup, iGroup, geoAngle, cm)
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "6bis" in 21400000000 to 22000000000 has no Appendix 8 branch. A broadcasting or
        ''' space-operation match on both sides within the separation limit is passed to
        ''' Resolution554, and any result is reported through OnNo9_7_Res554.
        ''' </summary>
        Private Sub Run9_7_6bis(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)

            'Applies Appendix 7 From RR Appendix 6 section 9.7 for BSS and FS sharing

            Dim RCM6bis As New Frequencies(New List(Of Frequency) From {New Frequency(21400000000L, 22000000000L)}, True, 0L)
            Dim cm As Frequencies = gOverlap.Intersect(RCM6bis)

            If cm.Data.Count > 0 Then
                Dim COMPUTE_6bisV As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim COMPUTE_6bisI As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                Dim PERMIT_06bisV As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}
                Dim PERMIT_06bisI As New List(Of FilingData.ServiceClassData.typClass) From {FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, FilingData.ServiceClassData.typClass.SpaceOperations, FilingData.ServiceClassData.typClass.Space_Telecommand, FilingData.ServiceClassData.typClass.Space_Telemetry, FilingData.ServiceClassData.typClass.Space_Tracking}

                'intersect the two lists for vGroup and iGroup
                Dim scVar1 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_6bisV.Intersect(PERMIT_06bisV).ToList
                Dim scVar2 As List(Of FilingData.ServiceClassData.typClass) = COMPUTE_6bisI.Intersect(PERMIT_06bisI).ToList

                ' orbSep is part of this condition, so above 12 nothing is reported for 6bis. At
                ' exactly 12 the check still runs.
                If scVar1.Count > 0 AndAlso scVar2.Count > 0 AndAlso orbSep <= 12 Then ',only 9.7 as optional to 9.6. if orbsep is greater no protection is required    'found an intersection
                    ' Resolution554 gets only geoAngle and the two groups, not orbSep or cm. A
                    ' Nothing result means no event is raised.
                    Dim res554Data As Res554Data = Resolution554(geoAngle, vGroup, iGroup) 'assume that the grouped bodies are in a global sense
                    If res554Data IsNot Nothing Then
                        ' The Res554 event is controlled by Include9_7_Arc, not by a switch of its
                        ' own. It carries the Data9_7 record with the False flag together with the
                        ' Resolution554 result.
                        If Include9_7_Arc Then
                            OnNo9_7_Res554(New Res554ResultEventArgs(vGroup, iGroup, New Data9_7("6bis", False, cm, scVar1, scVar2), res554Data)) 'Found Potential Non-Conformity "6bis"
                        End If
                    End If
                End If

                If Include9_7 Then
                    ' Counts the distinct iGroup classes outside the permitted list. For example,
                    ' iGroup {BSS_TV, FSS, FSS} with scVar2 {BSS_TV} gives 1. This runs whenever
                    ' cm is non-empty and Include9_7 is set, whether or not an event was raised.
                    Dim COMPUTE_6bisI_FAIL As Integer = COMPUTE_6bisI.Except(scVar2).Count 'this will show that not all services are protected
                End If

                If Include9_7 Then
                    ' Same count for vGroup against scVar1. For example, vGroup {FSS,
                    ' Space_Telemetry} keeps {Space_Telemetry} in scVar1, so the count is 1.
                    Dim COMPUTE_6bisV_FAIL As Integer = COMPUTE_6bisV.Except(scVar1).Count  'this will show that not all services are protected
                End If

            End If

        End Sub

    End Class

End Namespace
