' Turns coordination results that the ap5, ap30_a1 and ap30_a4 calculators raise as events into
' result-table entries, and sends their error, warning and message events to the messages list. A
' result handler does nothing while curItemTag is Nothing. Otherwise it picks a provision and
' calls AddToSummaryData with frequencies and one group's direction. It then calls
' AddToNoticeLevelData when that group's Parent.Parent has a NoticeID, and AddToGroupLevelData for
' a group that has a GroupID. Flag codes come from SetupSummaryFlag, SetupNoticeFlag and
' SetupGroupFlag, whose arguments vary by handler.
Partial Public Class frmIFICProcessing

    Inherits frmDock
    Implements frmDockInterface

#Region "Common Data"

#End Region

#Region " Interface members"
#Region " AP 5 Event handlers"

    ''' <summary>
    ''' Handles ap5.No9_12A and records the result under a No9_12A provision built here. The summary
    ''' and notice entries come from e.vGroup's side: its Parent's Direction and its Parent.Parent's
    ''' NoticeID. The group-level entry describes e.iGroup, so a single event touches both groups.
    ''' While curItemTag is Nothing the event is dropped and nothing is recorded.
    ''' </summary>
    Private Sub ap5_No9_12A(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupExResultEventArgs) Handles ap5.No9_12A
        ' This guard wraps all three Add calls, so none of them runs for an event that arrives
        ' while curItemTag is unset.
        If curItemTag IsNot Nothing Then
            ' add data to summary data 9.12 A and Provision 8
            Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12A)
            ' Every result handler in this class builds the summary flag with the same arguments
            ' (False, True, False). Only the provision, frequencies and direction differ between
            ' their summary calls.
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' Every AddToSummaryData call here passes an empty string as the second argument and
            ' False as the fifth. e.freq is the frequency set carried by the event, not a value
            ' derived from either group.
            AddToSummaryData(CurProvision, "", e.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)
            ' add data to notice level data
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
            ' NoticeID is nullable. When e.vGroup's grand-parent has none, the notice entry is
            ' skipped, but the summary call above has already been made and is not undone.
            If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(CurProvision, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            ' add data to group level data
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' Averages iGroup's frequencies in MHz, divides by 1000 and floors, giving whole GHz.
            ' An average of 14250 MHz gives 14.25 and is passed as 14, and 950 MHz gives 0.
            ' Math.Floor returns a Double, which is converted to Integer on assignment.
            Dim FreqInGHz As Integer = Math.Floor((e.iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
            ' The group-level entry depends only on iGroup having a GroupID; the summary and
            ' notice entries above do not depend on it.
            If e.iGroup.GroupID.HasValue Then
                ' Name and Direction come from iGroup.Parent, while the ID and the GHz figure come
                ' from iGroup itself.
                AddToGroupLevelData(CurProvision, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, e.iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as ap5_No9_12A, with the provision set to No9_13. ap5_No9_21A and ap5_No9_21B
    ''' follow the same pattern, so a change to how entries are built has to be repeated in each of
    ''' them.
    ''' </summary>
    Private Sub ap5_No9_13(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupExResultEventArgs) Handles ap5.No9_13
        If curItemTag IsNot Nothing Then
            ' add data to summary data 9.13 and Provision 9
            Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_13)
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            AddToSummaryData(CurProvision, "", e.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)
            ' add data to notice level data
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
            If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(CurProvision, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            ' add data to group level data
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' Same whole-GHz flooring as in ap5_No9_12A: a 3625 MHz average becomes 3.
            Dim FreqInGHz As Integer = Math.Floor((e.iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
            If e.iGroup.GroupID.HasValue Then
                ' As in the other plain handlers, the group row names the iGroup side while the
                ' notice row used the vGroup side.
                AddToGroupLevelData(CurProvision, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, e.iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Handles ap5.No9_21A. The frequencies come from e.Data, which must be a Data9_21, rather than
    ''' from the event arguments as in the No9_12A and No9_13 handlers. If e.Data is any other type,
    ''' the event is ignored and no message is added.
    ''' </summary>
    Private Sub ap5_No9_21A(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_21A
        ' check e.Data for type data9_21
        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 Then
            ' The TypeOf test above ensures this assignment does not throw InvalidCastException.
            Dim Data9_21_Item As Coordination.Appendix5.Data9_21 = e.Data
            ' add data to summary data 9.21A and Provision 11
            If curItemTag IsNot Nothing Then

                ' The provision is fixed at No9_21A. The Appendix 8 handlers below build the same
                ' provision, so entries from both routes carry No9_21A.
                Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A)
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' The summary uses Data9_21_Item.freq, while the group-level entry below uses
                ' iGroup's own average, so the two frequency figures can differ.
                AddToSummaryData(CurProvision, "", Data9_21_Item.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)
                ' add data to notice level data
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
                ' The notice entry again comes from the vGroup side and is skipped without a
                ' NoticeID.
                If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(CurProvision, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If
                ' add data to group level data
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
                Dim FreqInGHz As Integer = Math.Floor((e.iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
                If e.iGroup.GroupID.HasValue Then
                    ' Same group-level entry as in the other plain ap5 handlers; the only
                    ' difference from ap5_No9_12A is where the summary frequencies come from.
                    AddToGroupLevelData(CurProvision, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, e.iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles the Appendix 8 Case II result raised for No9_21A. e.Data must be a Data9_21 and
    ''' e.Result a ResultCaseII, or the event is ignored. data.blnType decides which group of the
    ''' result is the item side, used for the summary direction and the notice, and which is the
    ''' candidate, used for the group-level entry.
    ''' </summary>
    Private Sub ap5_No9_21A_AP8_CaseII(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_CaseII
        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso _
            TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then

            ' Both casts rely on the combined TypeOf test above; AndAlso skips the second test
            ' when the first fails.
            Dim API8_result As Coordination.Appendix8.ResultCaseII = e.Result
            Dim data As Coordination.Appendix5.Data9_21 = e.Data

            If curItemTag IsNot Nothing Then

                'Find code for Group not declared
                Dim ItemGroup As Coordination.Data.cGroupData = Nothing
                Dim CandidateGroup As Coordination.Data.cGroupData = Nothing
                ' With typCausing, the item side is API8_result.iEmiss.Parent and the candidate is
                ' API8_result.vGroup. typReceiving and typNone swap them. For example, with
                ' typCausing the direction and NoticeID come from the iEmiss.Parent group, and the
                ' group-level entry names vGroup.
                Select Case data.blnType
                    Case Coordination.Appendix5.typInterference.typCausing
                        ItemGroup = API8_result.iEmiss.Parent
                        CandidateGroup = API8_result.vGroup
                    Case Coordination.Appendix5.typInterference.typReceiving
                        ItemGroup = API8_result.vGroup
                        CandidateGroup = API8_result.iEmiss.Parent
                    Case Coordination.Appendix5.typInterference.typNone
                        ItemGroup = API8_result.vGroup
                        CandidateGroup = API8_result.iEmiss.Parent
                End Select

                ' Same No9_21A provision as the plain ap5_No9_21A handler.
                Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A)
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' Unlike the plain handlers, the direction comes from ItemGroup, so it follows the
                ' blnType choice above.
                AddToSummaryData(CurProvision, "", data.freq, ItemGroup.Parent.Direction, False, flgSummaryCode)

                ' add data to notice level data
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, data.blnType = Coordination.Appendix5.typInterference.typCausing, data.blnType = Coordination.Appendix5.typInterference.typReceiving, False, False)
                ' The notice row goes to the item side's notice. The causing/receiving flags
                ' passed in flgNoticeCode are both False for typNone.
                If ItemGroup.Parent.Parent.NoticeID.HasValue Then
                    ' The notice ID is read two levels above ItemGroup, from
                    ' ItemGroup.Parent.Parent.
                    AddToNoticeLevelData(CurProvision, ItemGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If
                ' add data to group level data
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
                ' Unlike the summary and notice rows, the group-level row describes the candidate
                ' group: its name, direction, ID and frequency. flgGroupCode's third argument is True
                ' here, unlike the plain ap5 handlers.
                Dim FreqInGHz As Integer = Math.Floor((CandidateGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
                If CandidateGroup.GroupID.HasValue Then
                    ' Skipped when the candidate has no GroupID; the summary and notice calls
                    ' above have already been made by then.
                    AddToGroupLevelData(CurProvision, CandidateGroup.Parent.Name, CandidateGroup.Parent.Direction, CandidateGroup.GroupID.Value, FreqInGHz, flgGroupCode)
                End If

            End If

        End If
    End Sub


    Private Sub ap5_No9_21A_AP8_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_Downlink
        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso _
            TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then

            Dim API8_result As Coordination.Appendix8.ResultCaseI_Downlink = e.Result
            Dim data As Coordination.Appendix5.Data9_21 = e.Data

            If curItemTag IsNot Nothing Then
                'Find code for Group not declared
                Dim ItemGroup As Coordination.Data.cGroupData = Nothing
                Dim CandidateGroup As Coordination.Data.cGroupData = Nothing
                ' typCausing gives ItemGroup = iEmiss.Parent and CandidateGroup = vES.Parent;
                ' typReceiving and typNone reverse the pair.
                Select Case data.blnType
                    Case Coordination.Appendix5.typInterference.typCausing
                        ItemGroup = API8_result.iEmiss.Parent
                        CandidateGroup = API8_result.vES.Parent
                    Case Coordination.Appendix5.typInterference.typReceiving
                        ItemGroup = API8_result.vES.Parent
                        CandidateGroup = API8_result.iEmiss.Parent
                    Case Coordination.Appendix5.typInterference.typNone
                        ItemGroup = API8_result.vES.Parent
                        CandidateGroup = API8_result.iEmiss.Parent
                End Select

                Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A)
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' The direction follows ItemGroup, so for typCausing it is the iEmiss.Parent
                ' group's Parent.Direction.
                AddToSummaryData(CurProvision, "", data.freq, ItemGroup.Parent.Direction, False, flgSummaryCode)

                ' add data to notice level data
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, data.blnType = Coordination.Appendix5.typInterference.typCausing, data.blnType = Coordination.Appendix5.typInterference.typReceiving, False, False)
                If ItemGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(CurProvision, ItemGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If
                ' add data to group level data
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
                ' The GHz figure is taken from the candidate group, the same group whose name and
                ' ID the entry records.
                Dim FreqInGHz As Integer = Math.Floor((CandidateGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
                If CandidateGroup.GroupID.HasValue Then
                    AddToGroupLevelData(CurProvision, CandidateGroup.Parent.Name, CandidateGroup.Parent.Direction, CandidateGroup.GroupID.Value, FreqInGHz, flgGroupCode)
                End If

            End If

        End If
    End Sub

    Private Sub ap5_No9_21A_AP8_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_Uplink
        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso _
            TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then

            Dim API8_result As Coordination.Appendix8.ResultCaseI_Uplink = e.Result
            Dim data As Coordination.Appendix5.Data9_21 = e.Data

            If curItemTag IsNot Nothing Then
                'Find code for Group not declared
                Dim ItemGroup As Coordination.Data.cGroupData = Nothing
                Dim CandidateGroup As Coordination.Data.cGroupData = Nothing
                ' Same side assignment as in ap5_No9_21A_AP8_CaseII: only typCausing puts
                ' iEmiss.Parent on the item side.
                Select Case data.blnType
                    Case Coordination.Appendix5.typInterference.typCausing
                        ItemGroup = API8_result.iEmiss.Parent
                        CandidateGroup = API8_result.vGroup
                    Case Coordination.Appendix5.typInterference.typReceiving
                        ItemGroup = API8_result.vGroup
                        CandidateGroup = API8_result.iEmiss.Parent
                    Case Coordination.Appendix5.typInterference.typNone
                        ItemGroup = API8_result.vGroup
                        CandidateGroup = API8_result.iEmiss.Parent
                End Select

                Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A)
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' From here on, the steps match the other No9_21A Appendix 8 handlers line for
                ' line.
                AddToSummaryData(CurProvision, "", data.freq, ItemGroup.Parent.Direction, False, flgSummaryCode)

                ' add data to notice level data
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, data.blnType = Coordination.Appendix5.typInterference.typCausing, data.blnType = Coordination.Appendix5.typInterference.typReceiving, False, False)
                If ItemGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(CurProvision, ItemGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If
                ' add data to group level data
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
                Dim FreqInGHz As Integer = Math.Floor((CandidateGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
                If CandidateGroup.GroupID.HasValue Then
                    AddToGroupLevelData(CurProvision, CandidateGroup.Parent.Name, CandidateGroup.Parent.Direction, CandidateGroup.GroupID.Value, FreqInGHz, flgGroupCode)
                End If

            End If

        End If
    End Sub

    Private Sub ap5_No9_21A_AP8_CaseI_Overall(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_CaseI_Overall
        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso _
            TypeOf e.Result Is Coordination.Appendix8.ResultOverall_CaseI Then

            Dim API8_Overall_result As Coordination.Appendix8.ResultOverall_CaseI = e.Result
            Dim data As Coordination.Appendix5.Data9_21 = e.Data

            If curItemTag IsNot Nothing Then
                'Find code for Group not declared
                Dim ItemGroup As Coordination.Data.cGroupData = Nothing
                Dim CandidateGroup As Coordination.Data.cGroupData = Nothing

                ' Uplink pairs objUp.vGroup with objUp.iEmiss.Parent. Downlink pairs
                ' objDown.vES.Parent with objDown.iEmiss.Parent, matching ap5_No9_21A_AP8_Uplink
                ' and ap5_No9_21A_AP8_Downlink.
                Select Case API8_Overall_result.dirGenerated
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        ' Within the uplink part, only typCausing puts the iEmiss.Parent group on
                        ' the item side.
                        Select Case data.blnType
                            Case Coordination.Appendix5.typInterference.typCausing
                                ItemGroup = API8_Overall_result.objUp.iEmiss.Parent
                                CandidateGroup = API8_Overall_result.objUp.vGroup
                            Case Coordination.Appendix5.typInterference.typReceiving
                                ItemGroup = API8_Overall_result.objUp.vGroup
                                CandidateGroup = API8_Overall_result.objUp.iEmiss.Parent
                            Case Coordination.Appendix5.typInterference.typNone
                                ItemGroup = API8_Overall_result.objUp.vGroup
                                CandidateGroup = API8_Overall_result.objUp.iEmiss.Parent
                        End Select
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        ' Within the downlink part, only typCausing puts the iEmiss.Parent group
                        ' on the item side; typReceiving and typNone put vES.Parent there.
                        Select Case data.blnType
                            Case Coordination.Appendix5.typInterference.typCausing
                                ItemGroup = API8_Overall_result.objDown.iEmiss.Parent
                                CandidateGroup = API8_Overall_result.objDown.vES.Parent
                            Case Coordination.Appendix5.typInterference.typReceiving
                                ItemGroup = API8_Overall_result.objDown.vES.Parent
                                CandidateGroup = API8_Overall_result.objDown.iEmiss.Parent
                            Case Coordination.Appendix5.typInterference.typNone
                                ItemGroup = API8_Overall_result.objDown.vES.Parent
                                CandidateGroup = API8_Overall_result.objDown.iEmiss.Parent
                        End Select
                End Select


                Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A)
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' Only the group selection above is specific to the overall result; the summary,
                ' notice and group steps are the same as in the other Appendix 8 handlers.
                AddToSummaryData(CurProvision, "", data.freq, ItemGroup.Parent.Direction, False, flgSummaryCode)

                ' add data to notice level data
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, data.blnType = Coordination.Appendix5.typInterference.typCausing, data.blnType = Coordination.Appendix5.typInterference.typReceiving, False, False)
                If ItemGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(CurProvision, ItemGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If
                ' add data to group level data
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
                Dim FreqInGHz As Integer = Math.Floor((CandidateGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
                If CandidateGroup.GroupID.HasValue Then
                    AddToGroupLevelData(CurProvision, CandidateGroup.Parent.Name, CandidateGroup.Parent.Direction, CandidateGroup.GroupID.Value, FreqInGHz, flgGroupCode)
                End If

            End If

        End If
    End Sub


    ''' <summary>
    ''' Handles the overall Case II result for No9_21A. It has a single part, obj, so no direction
    ''' switch is needed. The group selection mirrors ap5_No9_21A_AP8_CaseII, with obj in place of
    ''' the result itself.
    ''' </summary>
    Private Sub ap5_No9_21A_AP8_CaseII_Overall(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_21A_AP8_CaseII_Overall
        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 AndAlso _
            TypeOf e.Result Is Coordination.Appendix8.ResultOverall_CaseII Then

            Dim API8_Overall_result As Coordination.Appendix8.ResultOverall_CaseII = e.Result
            Dim data As Coordination.Appendix5.Data9_21 = e.Data

            If curItemTag IsNot Nothing Then
                'Find code for Group not declared
                Dim ItemGroup As Coordination.Data.cGroupData = Nothing
                Dim CandidateGroup As Coordination.Data.cGroupData = Nothing

                ' typCausing gives ItemGroup = obj.iEmiss.Parent and CandidateGroup = obj.vGroup;
                ' typReceiving and typNone reverse the pair.
                Select Case data.blnType
                    Case Coordination.Appendix5.typInterference.typCausing
                        ItemGroup = API8_Overall_result.obj.iEmiss.Parent
                        CandidateGroup = API8_Overall_result.obj.vGroup
                    Case Coordination.Appendix5.typInterference.typReceiving
                        ItemGroup = API8_Overall_result.obj.vGroup
                        CandidateGroup = API8_Overall_result.obj.iEmiss.Parent
                    Case Coordination.Appendix5.typInterference.typNone
                        ItemGroup = API8_Overall_result.obj.vGroup
                        CandidateGroup = API8_Overall_result.obj.iEmiss.Parent
                End Select

                Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21A)
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                AddToSummaryData(CurProvision, "", data.freq, ItemGroup.Parent.Direction, False, flgSummaryCode)

                ' add data to notice level data
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, data.blnType = Coordination.Appendix5.typInterference.typCausing, data.blnType = Coordination.Appendix5.typInterference.typReceiving, False, False)
                If ItemGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(CurProvision, ItemGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If
                ' add data to group level data
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
                ' The candidate's average frequency is floored to whole GHz, so 7750 MHz gives 7.
                Dim FreqInGHz As Integer = Math.Floor((CandidateGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
                If CandidateGroup.GroupID.HasValue Then
                    AddToGroupLevelData(CurProvision, CandidateGroup.Parent.Name, CandidateGroup.Parent.Direction, CandidateGroup.GroupID.Value, FreqInGHz, flgGroupCode)
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Same as ap5_No9_21A, but recorded under provision No9_21B. This event has no Appendix 8
    ''' handlers here.
    ''' </summary>
    Private Sub ap5_No9_21B(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_21B
        ' check e.Data for type data9_21
        If TypeOf e.Data Is Coordination.Appendix5.Data9_21 Then
            Dim Data9_21_Item As Coordination.Appendix5.Data9_21 = e.Data
            ' add data to summary data 9.21B and Provision 12
            If curItemTag IsNot Nothing Then

                Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_21B)
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' Data9_21_Item.freq supplies the summary frequencies, as in ap5_No9_21A.
                AddToSummaryData(CurProvision, "", Data9_21_Item.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)
                ' add data to notice level data
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
                If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(CurProvision, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If
                ' add data to group level data
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
                ' The GHz value comes from e.iGroup, independent of the Data9_21 frequencies used
                ' above.
                Dim FreqInGHz As Integer = Math.Floor((e.iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
                If e.iGroup.GroupID.HasValue Then
                    AddToGroupLevelData(CurProvision, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, e.iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds ap5 errors to the messages list as typError items: e.strMessage first, Nothing as the
    ''' third argument and e.Data.ToStringWithChildren as the fourth.
    ''' </summary>
    Private Sub ap5_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, Nothing, e.Data.ToStringWithChildren)
    End Sub

    ''' <summary>
    ''' Same as ap5_ErrorOccurred, but with typMessage.
    ''' </summary>
    Private Sub ap5_MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, Nothing, e.Data.ToStringWithChildren)
    End Sub

    ''' <summary>
    ''' Same as ap5_ErrorOccurred, but with typWarning.
    ''' </summary>
    Private Sub ap5_WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap5.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, Nothing, e.Data.ToStringWithChildren)
    End Sub
#End Region

#Region "AP30 A1  Event Handlers"

    ''' <summary>
    ''' Handles the plain ap30_a1 calculation result. Unlike the ap5 handlers, it does not build a
    ''' fixed provision; it passes e.Data.provision to all three Add calls, so the entries carry
    ''' whatever provision the event data holds. vGroup supplies the direction and notice, and the
    ''' parent of e.Result.iEmiss supplies the group-level entry.
    ''' </summary>
    Private Sub ap30_a1_PerformedCalculation(ByVal sender As Object, e As Coordination.Appendix30_Annex1.ResultEventArgs) Handles ap30_a1.PerformedCalculation

        ' Space_Coordination_Provision (0 Invalid data, 1 =9.5B, 2 = 9.6C, 3 =9.6D, 4=9.7B, 5=9.7B special,  6 = 9.11, 7 = 9.11A, _
        '                             8 = 9.12A, 9 = 9.13, A = 9.16, 10 = 9.17A, 11 = 9.21A, 12 = 9.21B, 13 = 9.27, 14 = 9.35, 15 = 4.5.4)

        If curItemTag IsNot Nothing Then
            ' There is no blnType switch here: vGroup always gives the summary direction and
            ' notice, whatever the interference type.
            Dim vGroup As Coordination.Data.cGroupData = e.Result.vGroup
            Dim iGroup As Coordination.Data.cGroupData = e.Result.iEmiss.Parent

            ' add data to summary data (all data flag)
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' The summary row uses the victim group parent's direction. The group-level row
            ' further down uses the interferer iGroup.
            AddToSummaryData(e.Data.provision, "", e.Data.freq, vGroup.Parent.Direction, False, flgSummaryCode)
            ' add data to notice level data
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
            ' Without a NoticeID on vGroup.Parent.Parent the notice entry is skipped, but the
            ' summary call above stays.
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(e.Data.provision, vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            ' add data to group level data
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' Whole GHz from iGroup's MHz average: 12100 MHz gives 12.
            Dim FreqInGHz As Integer = Math.Floor((iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
            If iGroup.GroupID.HasValue Then
                ' The group-level entry names iGroup's parent and direction; this handler passes
                ' False as the third group flag.
                AddToGroupLevelData(e.Data.provision, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
            End If
        End If

    End Sub

    Private Sub ap30_a1_PerformedCalculation_CaseI_Downlink(sender As Object, e As Coordination.Appendix30_Annex1.AP8ResultEventArgs) Handles ap30_a1.PerformedCalculation_CaseI_Downlink
        ' The result type is tested only when curItemTag is set; a result of any other type is
        ' ignored.
        If curItemTag IsNot Nothing AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Downlink = e.Result
            Dim vGroup As Coordination.Data.cGroupData = res.vES.Parent
            Dim iGroup As Coordination.Data.cGroupData = res.iEmiss.Parent

            ' Built from res.vES.Parent and res.iEmiss.Parent, the same groups as vGroup and
            ' iGroup.
            Dim Freqs As Frequencies = res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq)
            ' As in ap30_a1_PerformedCalculation, the provision is read from the event data rather
            ' than built here.
            Dim CurProvision As Coordination.Space_Coordination_Provision = e.Data.provision

            ' add data to summary data (all data flag)
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' The summary receives Freqs, the Intersect of the two groups' Freq, rather than
            ' e.Data.freq as in ap30_a1_PerformedCalculation.
            AddToSummaryData(CurProvision, "", Freqs, vGroup.Parent.Direction, False, flgSummaryCode)
            ' add data to notice level data
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
            ' The notice comes from the vES.Parent group's Parent.Parent, two levels above vGroup.
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(CurProvision, vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            ' add data to group level data
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            ' flgGroupCode's third argument is True in the three Appendix 8 handlers of this calculator
            ' and False in ap30_a1_PerformedCalculation.
            Dim FreqInGHz As Integer = Math.Floor((iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
            If iGroup.GroupID.HasValue Then
                ' The group-level entry still uses iGroup's full average, not the intersected
                ' Freqs passed to the summary.
                AddToGroupLevelData(CurProvision, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
            End If
        End If

    End Sub

    Private Sub ap30_a1_PerformedCalculation_CaseI_Uplink(sender As Object, e As Coordination.Appendix30_Annex1.AP8ResultEventArgs) Handles ap30_a1.PerformedCalculation_CaseI_Uplink
        If curItemTag IsNot Nothing AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Uplink = e.Result
            Dim vGroup As Coordination.Data.cGroupData = res.vGroup
            Dim iGroup As Coordination.Data.cGroupData = res.iEmiss.Parent

            ' Intersect is called on vGroup's Freq with the iEmiss.Parent group's Freq, so only
            ' the overlap of the two groups reaches the summary.
            Dim Freqs As Frequencies = res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq)
            Dim CurProvision As Coordination.Space_Coordination_Provision = e.Data.provision

            ' add data to summary data (all data flag)
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            AddToSummaryData(CurProvision, "", Freqs, vGroup.Parent.Direction, False, flgSummaryCode)
            ' add data to notice level data
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                ' The notice entry depends on vGroup.Parent.Parent having a NoticeID.
                AddToNoticeLevelData(CurProvision, vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            ' add data to group level data
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            Dim FreqInGHz As Integer = Math.Floor((iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
            If iGroup.GroupID.HasValue Then
                ' The third group flag is True here, as in the other Appendix 8 handlers of
                ' ap30_a1.
                AddToGroupLevelData(CurProvision, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
            End If
        End If

    End Sub

    Private Sub ap30_a1_PerformedCalculation_CaseII(sender As Object, e As Coordination.Appendix30_Annex1.AP8ResultEventArgs) Handles ap30_a1.PerformedCalculation_CaseII
        If curItemTag IsNot Nothing AndAlso TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then
            Dim res As Coordination.Appendix8.ResultCaseII = e.Result
            Dim vGroup As Coordination.Data.cGroupData = res.vGroup
            Dim iGroup As Coordination.Data.cGroupData = res.iEmiss.Parent

            ' The summary frequencies are the Intersect of res.vGroup.Freq and the iEmiss.Parent
            ' group's Freq.
            Dim Freqs As Frequencies = res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq)
            Dim CurProvision As Coordination.Space_Coordination_Provision = e.Data.provision

            ' add data to summary data (all data flag)
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            AddToSummaryData(CurProvision, "", Freqs, vGroup.Parent.Direction, False, flgSummaryCode)
            ' add data to notice level data
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                ' The notice entry is skipped when vGroup's grand-parent has no NoticeID.
                AddToNoticeLevelData(CurProvision, vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            ' add data to group level data
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            Dim FreqInGHz As Integer = Math.Floor((iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
            If iGroup.GroupID.HasValue Then
                ' The group-level entry uses the iEmiss.Parent group's name, direction, ID and
                ' floored GHz average.
                AddToGroupLevelData(CurProvision, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
            End If
        End If

    End Sub

    ''' <summary>
    ''' ap30_a1 errors go to the messages list as typError items, built the same way as for ap5.
    ''' </summary>
    Private Sub ap30_a1_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap30_a1.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, Nothing, e.Data.ToStringWithChildren)
    End Sub

    ''' <summary>
    ''' Same as ap30_a1_ErrorOccurred, but with typMessage.
    ''' </summary>
    Private Sub ap30_a1_MessageOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap30_a1.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, Nothing, e.Data.ToStringWithChildren)
    End Sub

    ''' <summary>
    ''' Same as ap30_a1_ErrorOccurred, but with typWarning.
    ''' </summary>
    Private Sub ap30_a1_WarningOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap30_a1.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, Nothing, e.Data.ToStringWithChildren)
    End Sub

#End Region

#Region "AP30 A4  Event Handlers"

    ''' <summary>
    ''' Handles the ap30_a4 calculation result and always records it under a No4_5_4 provision built
    ''' here. vGroup supplies the summary direction and notice. The parent of e.Result.iEmiss
    ''' supplies the group-level entry.
    ''' </summary>
    Private Sub ap30_a4_PerformedCalculation(ByVal sender As Object, e As Coordination.Appendix30_Annex4.ResultEventArgs) Handles ap30_a4.PerformedCalculation
        If curItemTag IsNot Nothing Then

            Dim vGroup As Coordination.Data.cGroupData = e.Result.vGroup
            Dim iGroup As Coordination.Data.cGroupData = e.Result.iEmiss.Parent

            ' The provision is fixed, unlike the ap30_a1 handlers, which read it from e.Data.
            Dim CurProvision As New Coordination.Space_Coordination_Provision(Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No4_5_4)
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' The summary uses e.Data.freq and vGroup's Parent.Direction.
            AddToSummaryData(CurProvision, "", e.Data.freq, vGroup.Parent.Direction, False, flgSummaryCode)
            ' add data to notice level data
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, True, False, False)
            ' flgNoticeCode's fourth argument is True here, unlike the other non-Appendix 8 handlers.
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                ' The notice entry depends on vGroup.Parent.Parent having a NoticeID; the summary
                ' call above does not.
                AddToNoticeLevelData(CurProvision, vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            ' add data to group level data
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' Whole GHz from iGroup's average: 11450 MHz gives 11.
            Dim FreqInGHz As Integer = Math.Floor((iGroup.Freq.Average(Frequency.enumType.MHz)) / 1000)
            If iGroup.GroupID.HasValue Then
                ' The group-level entry uses iGroup's parent name and direction with its own
                ' GroupID; the third group flag is False.
                AddToGroupLevelData(CurProvision, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, FreqInGHz, flgGroupCode)
            End If
        End If
    End Sub


    ''' <summary>
    ''' ap30_a4 errors go to the messages list as typError items, built the same way as for ap5 and
    ''' ap30_a1.
    ''' </summary>
    Private Sub ap30_a4_ErrorOccurred(ByVal sender As Object, ByVal e As Coordination.InterfaceDataEventArgs) Handles ap30_a4.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, Nothing, e.Data.ToStringWithChildren)
    End Sub

#End Region
#End Region

End Class
