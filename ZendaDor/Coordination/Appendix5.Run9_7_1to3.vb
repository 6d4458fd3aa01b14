' Applies the band and service-class screens for the 9.7 cases labelled "1", "2", "2A", "2B" and
' "2bis" to one pair of groups, and picks the 9.7.2 and 9.7.3 screens from the WRC rule set that
' ApplicableWRCRules gives for iGroup. Each case method first intersects gOverlap with a fixed
' band list and stops if nothing is left. It then intersects each group's service classes with a
' fixed class list. When both groups keep a listed class, orbSep against a case threshold picks
' between raising OnNo9_7_Arc (if Include9_7_Arc is set) and calling RunAppendix8 with True (if
' Include9_7_Optional is set). Apart from that choice, any classes outside the list on either side
' go to RunAppendix8 under label "9" when Include9_7 and Include9_7_AP8 are both set. The methods
' keep no state of their own and read only the Include flags and ApplicableWRCRules of the
' enclosing Appendix5.
Imports ZendaDor.Histograms
Imports ZendaDor.Stations
Imports ZendaDor.cAppPath
Imports ZendaDor.Coordination.SatNetSimulator
Imports ZendaDor.Coordination.Server
Imports ZendaDor.Coordination.cLog

Namespace Coordination
    Partial Public Class Appendix5

        ''' <summary>
        ''' Screens the pair for case "1": bands between 3.4 and 7.075 GHz, the six
        ''' broadcasting-satellite, BS and LR_TRK classes, and an inclusive orbSep threshold of 8.
        ''' Unlike the 9.7.2 cases it makes no PlanID test, so groups of planned notices are
        ''' screened as well.
        ''' </summary>
        Private Sub Run9_7_1_WRC12(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            ' Band edges are in hertz: 3.4–4.2, 5.725–5.85, 5.85–6.725 and 7.025–7.075 GHz. The
            ' two middle entries meet at 5.85 GHz, so together they cover 5.725–6.725 GHz.
            Dim f1 As New Frequencies(New List(Of Frequency) From {
                New Frequency(3400000000, 4200000000),
                New Frequency(5725000000, 5850000000),
                New Frequency(5850000000, 6725000000),
                New Frequency(7025000000, 7075000000)
           }, True, 0)

            Dim oLap As Frequencies

            ' oLap keeps only the parts of gOverlap inside f1. It is the gate below and also the
            ' band set passed in every Data9_7 and RunAppendix8 call, so later stages see only the
            ' overlap within these bands, not all of gOverlap.
            oLap = gOverlap.Intersect(f1)

            ' With no overlap in these bands the case does not apply, and nothing is raised or
            ' run, including the label "9" runs further down.
            If oLap.Data.Count > 0 Then

                ' The lists are used as ServiceClasses returns them and are not changed here.
                ' Intersect and Except below build new lists with duplicates removed.
                Dim vClass As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim iClass As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                ' The vGroup and iGroup lists hold the same six classes, so a class qualifies for
                ' this case the same way on either side.
                Dim v9_7_1_Class As List(Of FilingData.ServiceClassData.typClass) =
               New List(Of FilingData.ServiceClassData.typClass) From
               {
                   FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                   FilingData.ServiceClassData.typClass.BS,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                   FilingData.ServiceClassData.typClass.LR_TRK_DNAV
               }
                Dim i9_7_1_Class As List(Of FilingData.ServiceClassData.typClass) =
               New List(Of FilingData.ServiceClassData.typClass) From
               {
                   FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                   FilingData.ServiceClassData.typClass.BS,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                   FilingData.ServiceClassData.typClass.LR_TRK_DNAV
               }

                ' v9_7_1 and i9_7_1 are the listed classes each group actually has, without
                ' duplicates and in the group's own order. For example, vClass {BSS_TV, BS,
                ' BSS_TV} gives {BSS_TV, BS}.
                Dim v9_7_1 As List(Of FilingData.ServiceClassData.typClass) =
               vClass.Intersect(v9_7_1_Class).ToList()
                Dim i9_7_1 As List(Of FilingData.ServiceClassData.typClass) =
               iClass.Intersect(i9_7_1_Class).ToList()

                ' The case outcome needs a listed class on both sides. If only one side has one,
                ' this block is skipped and the pair is handled only by the label "9" checks
                ' below.
                If v9_7_1.Count > 0 AndAlso i9_7_1.Count > 0 Then

                    ' The comparison is inclusive: orbSep of exactly 8 takes the arc branch and
                    ' 8.5 takes the optional branch. Only one branch is reached, and each has its
                    ' own flag, so with that flag off the pair gets no case "1" result.
                    If orbSep <= 8 Then
                        If Me.Include9_7_Arc Then
                            ' The event carries both groups and a Data9_7 labelled "1" with False
                            ' as its second argument, the narrowed band set, and only the matched
                            ' classes rather than the full class lists.
                            Me.OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("1", False, oLap, v9_7_1, i9_7_1)))
                        End If
                    Else
                        If Me.Include9_7_Optional Then
                            ' Same Data9_7 contents as the event except that the second argument
                            ' is True. geoAngle is used only as a pass-through to RunAppendix8.
                            Me.RunAppendix8(New Data9_7("1", True, oLap, v9_7_1, i9_7_1), vGroup, iGroup, geoAngle, oLap)
                        End If
                    End If

                End If


                ' Runs whether or not the block above did anything. The iGroup classes outside the
                ' list are paired with the full vClass. When i9_7_1 is empty, the Except returns
                ' all of iClass, so a group with no listed class is sent whole to RunAppendix8.
                If Me.Include9_7 AndAlso iClass.Except(i9_7_1).Count > 0 AndAlso Me.Include9_7_AP8 Then
                    Me.RunAppendix8(New Data9_7("9", False, oLap, vClass, iClass.Except(i9_7_1).ToList), vGroup, iGroup, geoAngle, oLap)
                End If

                ' Mirror of the previous check for vGroup's unlisted classes, paired with the full
                ' iClass. The two checks are independent. With vClass {BS, X} and iClass {Y},
                ' where X and Y are unlisted classes, this makes two calls: one with ({BS, X},
                ' {Y}) and one with ({X}, {Y}).
                If Me.Include9_7 AndAlso vClass.Except(v9_7_1).Count > 0 AndAlso Me.Include9_7_AP8 Then
                    Me.RunAppendix8(New Data9_7("9", False, oLap, vClass.Except(v9_7_1).ToList, iClass), vGroup, iGroup, geoAngle, oLap)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Same bands, classes, flags and label as Run9_7_1_WRC12. The only difference is the
        ''' orbSep threshold of 7 instead of 8.
        ''' </summary>
        Private Sub Run9_7_1_WRC15(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            Dim f1 As New Frequencies(New List(Of Frequency) From {
                New Frequency(3400000000, 4200000000),
                New Frequency(5725000000, 5850000000),
                New Frequency(5850000000, 6725000000),
                New Frequency(7025000000, 7075000000)
           }, True, 0)

            Dim oLap As Frequencies

            oLap = gOverlap.Intersect(f1)

            If oLap.Data.Count > 0 Then

                Dim vClass As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                Dim iClass As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                Dim v9_7_1_Class As List(Of FilingData.ServiceClassData.typClass) =
               New List(Of FilingData.ServiceClassData.typClass) From
               {
                   FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                   FilingData.ServiceClassData.typClass.BS,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                   FilingData.ServiceClassData.typClass.LR_TRK_DNAV
               }
                Dim i9_7_1_Class As List(Of FilingData.ServiceClassData.typClass) =
               New List(Of FilingData.ServiceClassData.typClass) From
               {
                   FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                   FilingData.ServiceClassData.typClass.BS,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                   FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                   FilingData.ServiceClassData.typClass.LR_TRK_DNAV
               }

                Dim v9_7_1 As List(Of FilingData.ServiceClassData.typClass) =
               vClass.Intersect(v9_7_1_Class).ToList()
                Dim i9_7_1 As List(Of FilingData.ServiceClassData.typClass) =
               iClass.Intersect(i9_7_1_Class).ToList()

                If v9_7_1.Count > 0 AndAlso i9_7_1.Count > 0 Then

                    ' Inclusive threshold of 7: orbSep 7 raises the arc event, and 7.5 goes to the
                    ' optional RunAppendix8 call.
                    If orbSep <= 7 Then
                        If Me.Include9_7_Arc Then
                            Me.OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("1", False, oLap, v9_7_1, i9_7_1)))
                        End If
                    Else
                        If Me.Include9_7_Optional Then
                            Me.RunAppendix8(New Data9_7("1", True, oLap, v9_7_1, i9_7_1), vGroup, iGroup, geoAngle, oLap)
                        End If
                    End If

                End If


                ' As in the WRC12 variant, the two label "9" checks run regardless of the
                ' threshold result and of each other.
                If Me.Include9_7 AndAlso iClass.Except(i9_7_1).Count > 0 AndAlso Me.Include9_7_AP8 Then
                    Me.RunAppendix8(New Data9_7("9", False, oLap, vClass, iClass.Except(i9_7_1).ToList), vGroup, iGroup, geoAngle, oLap)
                End If

                If Me.Include9_7 AndAlso vClass.Except(v9_7_1).Count > 0 AndAlso Me.Include9_7_AP8 Then
                    Me.RunAppendix8(New Data9_7("9", False, oLap, vClass.Except(v9_7_1).ToList, iClass), vGroup, iGroup, geoAngle, oLap)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Picks the 9.7.2 case methods from the WRC rule set returned for iGroup; vGroup is not
        ''' consulted. WRC12 runs the case "2" screen and any other value runs "2A" instead. Both
        ''' paths then run "2B" and "2bis".
        ''' </summary>
        Private Sub Run9_7_2(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            Dim wrcR As WRCRules = Me.ApplicableWRCRules(iGroup)

            If wrcR = WRCRules.WRC12 Then
                Me.Run9_7_2_WRC12(orbSep, geoAngle, gOverlap, vGroup, iGroup)
                ' The 2B and 2bis screens run under WRC12 too, each on its own band. Their label
                ' "9" calls can therefore come on top of those from case "2" for the same pair.
                Me.Run9_7_2B_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)
                Me.Run9_7_2bis_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)
            Else
                Me.Run9_7_2A_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)
                Me.Run9_7_2B_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)
                Me.Run9_7_2bis_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)
            End If

        End Sub

        ''' <summary>
        ''' Case "2" screen for bands from 10.95 to 14.5 GHz with an inclusive threshold of 7. It
        ''' adds BC_FG and BC_ALLOT to the case "1" classes and applies only when neither notice has
        ''' a plan.
        ''' </summary>
        Private Sub Run9_7_2_WRC12(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            ' Band edges in hertz: 10.95–11.2, 11.45–11.7, 11.7–12.2, 12.2–12.5, 12.5–12.75 and
            ' 13.75–14.5 GHz. The span from 11.45 to 12.75 GHz has no gap.
            Dim f2 As New Frequencies(New List(Of Frequency) From {
                New Frequency(10950000000, 11200000000),
                New Frequency(11450000000, 11700000000),
                New Frequency(11700000000, 12200000000),
                New Frequency(12200000000, 12500000000),
                New Frequency(12500000000, 12750000000),
                New Frequency(13750000000, 14500000000)
           }, True, 0)

            Dim oLap As Frequencies

            oLap = gOverlap.Intersect(f2)

            If oLap.Data.Count > 0 Then
                ' Reads PlanID two levels above each group. If either is anything but None, the
                ' method ends with no event and no RunAppendix8 call, including the label "9"
                ' runs.
                If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then

                    Dim vClass As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                    Dim iClass As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                    ' Eight classes, the same on both sides, so a BC_FG group now counts as listed
                    ' where it would not for case "1".
                    Dim v9_7_2_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.BC_FG,
                       FilingData.ServiceClassData.typClass.BC_ALLOT,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }
                    Dim i9_7_2_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.BC_FG,
                       FilingData.ServiceClassData.typClass.BC_ALLOT,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }

                    Dim v9_7_2 As List(Of FilingData.ServiceClassData.typClass) =
                   vClass.Intersect(v9_7_2_Class).ToList()
                    Dim i9_7_2 As List(Of FilingData.ServiceClassData.typClass) =
                   iClass.Intersect(i9_7_2_Class).ToList()

                    If v9_7_2.Count > 0 AndAlso i9_7_2.Count > 0 Then

                        ' Inclusive: orbSep 7 raises the arc event, and anything above 7 takes the
                        ' optional path.
                        If orbSep <= 7 Then
                            If Me.Include9_7_Arc Then
                                Me.OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("2", False, oLap, v9_7_2, i9_7_2)))
                            End If
                        Else
                            If Me.Include9_7_Optional Then
                                Me.RunAppendix8(New Data9_7("2", True, oLap, v9_7_2, i9_7_2), vGroup, iGroup, geoAngle, oLap)
                            End If
                        End If

                    End If

                    ' The unlisted-class checks match case "1" but sit inside the PlanID test, so
                    ' planned notices get no label "9" run from this case.
                    If Me.Include9_7 AndAlso iClass.Except(i9_7_2).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass, iClass.Except(i9_7_2).ToList), vGroup, iGroup, geoAngle, oLap)
                    End If

                    If Me.Include9_7 AndAlso vClass.Except(v9_7_2).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass.Except(v9_7_2).ToList, iClass), vGroup, iGroup, geoAngle, oLap)
                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "2A" uses the same bands, classes and PlanID rule as case "2" but an orbSep
        ''' threshold of 6. A pair at 6.5 therefore goes to the optional RunAppendix8 call here,
        ''' where case "2" would raise the arc event.
        ''' </summary>
        Private Sub Run9_7_2A_WRC15(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            Dim fA As New Frequencies(New List(Of Frequency) From {
                New Frequency(10950000000, 11200000000),
                New Frequency(11450000000, 11700000000),
                New Frequency(11700000000, 12200000000),
                New Frequency(12200000000, 12500000000),
                New Frequency(12500000000, 12750000000),
                New Frequency(13750000000, 14500000000)
           }, True, 0)

            Dim oLap As Frequencies

            oLap = gOverlap.Intersect(fA)

            If oLap.Data.Count > 0 Then
                If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then

                    Dim vClass As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                    Dim iClass As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                    Dim v9_7_2A_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.BC_FG,
                       FilingData.ServiceClassData.typClass.BC_ALLOT,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }
                    Dim i9_7_2A_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.BC_FG,
                       FilingData.ServiceClassData.typClass.BC_ALLOT,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }

                    Dim v9_7_2A As List(Of FilingData.ServiceClassData.typClass) =
                   vClass.Intersect(v9_7_2A_Class).ToList()
                    Dim i9_7_2A As List(Of FilingData.ServiceClassData.typClass) =
                   iClass.Intersect(i9_7_2A_Class).ToList()

                    If v9_7_2A.Count > 0 AndAlso i9_7_2A.Count > 0 Then

                        ' orbSep of exactly 6 still raises the arc event.
                        If orbSep <= 6 Then
                            If Me.Include9_7_Arc Then
                                Me.OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("2A", False, oLap, v9_7_2A, i9_7_2A)))
                            End If
                        Else
                            If Me.Include9_7_Optional Then
                                Me.RunAppendix8(New Data9_7("2A", True, oLap, v9_7_2A, i9_7_2A), vGroup, iGroup, geoAngle, oLap)
                            End If
                        End If

                    End If

                    ' Label "9" runs here carry the case "2A" overlap, the same bands that case
                    ' "2" would pass.
                    If Me.Include9_7 AndAlso iClass.Except(i9_7_2A).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass, iClass.Except(i9_7_2A).ToList), vGroup, iGroup, geoAngle, oLap)
                    End If

                    If Me.Include9_7 AndAlso vClass.Except(v9_7_2A).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass.Except(v9_7_2A).ToList, iClass), vGroup, iGroup, geoAngle, oLap)
                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "2B" for the single band 14.5–14.8 GHz, called by Run9_7_2 in both of its branches.
        ''' Its class list drops BC_FG and BC_ALLOT and adds EarthExploration, SOS_SRS_A and
        ''' SOS_SRS_P. The threshold is 6.
        ''' </summary>
        Private Sub Run9_7_2B_WRC15(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            Dim fB As New Frequencies(New List(Of Frequency) From {
                New Frequency(14500000000, 14800000000)
           }, True, 0)

            Dim oLap As Frequencies

            oLap = gOverlap.Intersect(fB)

            If oLap.Data.Count > 0 Then
                ' Same PlanID gate as the other 9.7.2 cases: a plan on either notice stops all
                ' results for this band.
                If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then

                    Dim vClass As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                    Dim iClass As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                    ' Nine classes, the same on both sides. A pair where one side has only
                    ' EarthExploration and the other only BS passes the both-sides test here, but
                    ' in case "2" the EarthExploration side would have no listed class.
                    Dim v9_7_2B_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.EarthExploration, 'Earth Exploration Satellite
                       FilingData.ServiceClassData.typClass.SOS_SRS_A,
                       FilingData.ServiceClassData.typClass.SOS_SRS_P,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }
                    Dim i9_7_2B_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.EarthExploration, 'Earth Exploration Satellite
                       FilingData.ServiceClassData.typClass.SOS_SRS_A,
                       FilingData.ServiceClassData.typClass.SOS_SRS_P,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }

                    Dim v9_7_2B As List(Of FilingData.ServiceClassData.typClass) =
                   vClass.Intersect(v9_7_2B_Class).ToList()
                    Dim i9_7_2B As List(Of FilingData.ServiceClassData.typClass) =
                   iClass.Intersect(i9_7_2B_Class).ToList()

                    If v9_7_2B.Count > 0 AndAlso i9_7_2B.Count > 0 Then

                        ' Inclusive threshold of 6, as in case "2A".
                        If orbSep <= 6 Then
                            If Me.Include9_7_Arc Then
                                Me.OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("2B", False, oLap, v9_7_2B, i9_7_2B)))
                            End If
                        Else
                            If Me.Include9_7_Optional Then
                                Me.RunAppendix8(New Data9_7("2B", True, oLap, v9_7_2B, i9_7_2B), vGroup, iGroup, geoAngle, oLap)
                            End If
                        End If

                    End If


                    ' These label "9" runs carry an oLap limited to 14.5–14.8 GHz, so they are
                    ' separate calls from any that case "2" or "2A" makes for the lower bands.
                    If Me.Include9_7 AndAlso iClass.Except(i9_7_2B).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass, iClass.Except(i9_7_2B).ToList), vGroup, iGroup, geoAngle, oLap)
                    End If

                    If Me.Include9_7 AndAlso vClass.Except(v9_7_2B).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass.Except(v9_7_2B).ToList, iClass), vGroup, iGroup, geoAngle, oLap)
                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Case "2bis" for the single band 13.4–13.65 GHz. The classes, PlanID rule, threshold of 6
        ''' and flags all match case "2B"; only the band and the label differ.
        ''' </summary>
        Private Sub Run9_7_2bis_WRC15(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            Dim fbis As New Frequencies(New List(Of Frequency) From {
                New Frequency(13400000000, 13650000000)
           }, True, 0)

            Dim oLap As Frequencies

            ' Only the part of gOverlap inside 13.4–13.65 GHz survives, which lies outside every
            ' band of cases "2" and "2A".
            oLap = gOverlap.Intersect(fbis)

            If oLap.Data.Count > 0 Then
                If vGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None AndAlso iGroup.Parent.Parent.PlanID = FilingData.NoticeData.typPlanID.None Then

                    Dim vClass As List(Of FilingData.ServiceClassData.typClass) = vGroup.ServiceClasses
                    Dim iClass As List(Of FilingData.ServiceClassData.typClass) = iGroup.ServiceClasses

                    Dim v9_7_2bis_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.EarthExploration, 'Earth Exploration Satellite
                       FilingData.ServiceClassData.typClass.SOS_SRS_A,
                       FilingData.ServiceClassData.typClass.SOS_SRS_P,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }
                    Dim i9_7_2bis_Class As List(Of FilingData.ServiceClassData.typClass) =
                   New List(Of FilingData.ServiceClassData.typClass) From
                   {
                       FilingData.ServiceClassData.typClass.BSS_Sound, FilingData.ServiceClassData.typClass.BSS_TV, 'Broadcast-Satellite
                       FilingData.ServiceClassData.typClass.EarthExploration, 'Earth Exploration Satellite
                       FilingData.ServiceClassData.typClass.SOS_SRS_A,
                       FilingData.ServiceClassData.typClass.SOS_SRS_P,
                       FilingData.ServiceClassData.typClass.BS,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPAV,
                       FilingData.ServiceClassData.typClass.LR_TRK_UPA,
                       FilingData.ServiceClassData.typClass.LR_TRK_DNAV
                   }

                    Dim v9_7_2bis As List(Of FilingData.ServiceClassData.typClass) =
                   vClass.Intersect(v9_7_2bis_Class).ToList()
                    Dim i9_7_2bis As List(Of FilingData.ServiceClassData.typClass) =
                   iClass.Intersect(i9_7_2bis_Class).ToList()

                    If v9_7_2bis.Count > 0 AndAlso i9_7_2bis.Count > 0 Then

                        ' orbSep of exactly 6 goes to the arc event with label "2bis".
                        If orbSep <= 6 Then
                            If Me.Include9_7_Arc Then
                                Me.OnNo9_7_Arc(New GroupResultEventArgs(vGroup, iGroup, New Data9_7("2bis", False, oLap, v9_7_2bis, i9_7_2bis)))
                            End If
                        Else
                            If Me.Include9_7_Optional Then
                                Me.RunAppendix8(New Data9_7("2bis", True, oLap, v9_7_2bis, i9_7_2bis), vGroup, iGroup, geoAngle, oLap)
                            End If
                        End If

                    End If


                    ' The label "9" string is the same in every case, so among the Data9_7
                    ' arguments built here only the band set in oLap shows which case produced the
                    ' run.
                    If Me.Include9_7 AndAlso iClass.Except(i9_7_2bis).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass, iClass.Except(i9_7_2bis).ToList), vGroup, iGroup, geoAngle, oLap)
                    End If

                    If Me.Include9_7 AndAlso vClass.Except(v9_7_2bis).Count > 0 AndAlso Me.Include9_7_AP8 Then
                        Me.RunAppendix8(New Data9_7("9", False, oLap, vClass.Except(v9_7_2bis).ToList, iClass), vGroup, iGroup, geoAngle, oLap)
                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Picks the 9.7.3 screens from iGroup's WRC rule set. WRC12 and WRC15 both use the WRC15
        ''' screen, while any other value, not only WRC19, runs the WRC19 screen followed by the
        ''' 3bis screen.
        ''' </summary>
        Private Sub Run9_7_3(orbSep As Single, geoAngle As Single, gOverlap As Frequencies, vGroup As Data.cGroupData, iGroup As Data.cGroupData)
            Dim wrcR As WRCRules = Me.ApplicableWRCRules(iGroup)

            If wrcR = WRCRules.WRC15 OrElse wrcR = WRCRules.WRC12 Then
                Me.Run9_7_3_WRC15(orbSep, geoAngle, gOverlap, vGroup, iGroup)
            Else
                ' Both calls get identical arguments and run one after the other, so each can
                ' raise its own events or RunAppendix8 calls for the pair.
                Me.Run9_7_3_WRC19(orbSep, geoAngle, gOverlap, vGroup, iGroup)
                Me.Run9_7_3bis(orbSep, geoAngle, gOverlap, vGroup, iGroup)
            End If

        End Sub

    End Class

End Namespace
