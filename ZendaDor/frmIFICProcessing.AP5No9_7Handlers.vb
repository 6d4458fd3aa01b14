' Handles the No. 9.7, 9.7A, 9.7B and 9.12 result events raised by the ap5 object and turns each
' one into rows in the summary, notice-level and group-level tables of the processing form. Each
' handler does nothing unless curItemTag is set. Each handler then picks the provision the row
' belongs to, which is No9_7, or Subsequent_finding when ap5.Tag reads "CR/E" (in the handlers
' that check it). It then works out which group is interfering and which is the victim, builds a
' flag set per table with SetupSummaryFlag, SetupNoticeFlag and SetupGroupFlag, and passes them to
' AddToSummaryData, AddToNoticeLevelData and AddToGroupLevelData in that order. Notice rows are
' skipped when the notice has no NoticeID, and group rows are skipped when the group has no
' GroupID.
Imports PRILATRO.BR.SS_Space
Imports System.Math

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

#Region "Appendix #5 object management"
    ' Fired when 9.7 is ok under R47 (Appendix 8 - Case 2)
    Private Sub ap5_No9_7_AP8_CaseII(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_CaseII
        ' Both the data and the result must have the expected runtime types before the implicit
        ' casts below. If either check fails, the event is dropped without recording anything.
        If TypeOf (e.Data) Is Coordination.Appendix5.Data9_7 AndAlso _
            TypeOf (e.Result) Is Coordination.Appendix8.ResultCaseII Then
            ' The assignment from e.Result relies on the TypeOf check above; without that check, a
            ' result of another Appendix 8 case would fail the conversion at run time.
            Dim ap8 As Coordination.Appendix8.ResultCaseII = e.Result
            Dim a As Coordination.Appendix5.Data9_7 = e.Data

            ' Inside the With block, a leading dot (.iEmiss, .vGroup) refers to members of the
            ' Case II result.
            With ap8
                ' With no current item tag there is nothing to attach rows to, so the whole event
                ' is ignored.
                If curItemTag IsNot Nothing Then
                    Dim curI_Group As Coordination.Data.cGroupData = Nothing
                    Dim curV_Group As Coordination.Data.cGroupData = Nothing
                    ' This decides which side of the result plays the interfering role. When the
                    ' filing causes interference, the emission's group is the interferer and
                    ' vGroup is the victim; otherwise the roles swap. If blnType matches none of
                    ' the cases, both groups stay Nothing and the later .Parent accesses throw.
                    Select Case a.blnType
                        Case Coordination.Appendix5.typInterference.typCausing
                            curI_Group = .iEmiss.Parent
                            curV_Group = .vGroup
                        ' typNone takes the same role assignment as typReceiving, so vGroup counts
                        ' as the interfering side in both cases.
                        Case Coordination.Appendix5.typInterference.typReceiving, Coordination.Appendix5.typInterference.typNone
                            curI_Group = .vGroup
                            curV_Group = .iEmiss.Parent
                    End Select

                    ' The default provision is No9_7; the CR/E check below may replace it.
                    Dim item_type As New Coordination.Space_Coordination_Provision( _
                        Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)
                    ' When ap5 is tagged "CR/E", every row from this event is filed under
                    ' Subsequent_finding instead of No9_7.
                    If ap5.Tag IsNot Nothing AndAlso ap5.Tag.ToString = "CR/E" Then
                        item_type = New Coordination.Space_Coordination_Provision( _
                            Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Subsequent_finding)
                    End If
                    'record data on the tables.
                    ' Summary 
                    Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode
                    ' For an optional finding only the third summary flag argument is set; for a
                    ' required finding only the second is set.
                    If a.blnOptional Then
                        flgSummaryCode = SetupSummaryFlag(False, False, True)
                    Else
                        flgSummaryCode = SetupSummaryFlag(False, True, False)
                    End If
                    ' The summary row takes its direction from the interfering group's parent, and
                    ' a.blnOptional is passed along with the flags.
                    AddToSummaryData(item_type, "", a.freq, curI_Group.Parent.Direction, a.blnOptional, flgSummaryCode)

                    ' Notice Data 
                    Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = Nothing
                    ' In the optional branch only the last notice flag argument is set. In the
                    ' required branch the second is set, and the third or fourth reflects whether
                    ' the filing is causing or receiving; for typNone neither of them is set.
                    If a.blnOptional Then
                        flgNoticeCode = SetupNoticeFlag(False, False, False, False, False, True)
                    Else
                        flgNoticeCode = SetupNoticeFlag(False, True, _
                                            a.blnType = Coordination.Appendix5.typInterference.typCausing, _
                                            a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                            False, False)
                    End If
                    ' The notice row belongs to the interfering group's grandparent, and it is
                    ' written only when that object carries a NoticeID.
                    If curI_Group.Parent.Parent.NoticeID.HasValue Then
                        AddToNoticeLevelData(item_type, curI_Group.Parent.Parent.NoticeID.Value, flgNoticeCode)
                    End If

                    'Group Data 
                    Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = Nothing
                    ' For group rows, an optional finding sets only the fifth argument. A required
                    ' finding sets the second, plus the third when the type is causing or
                    ' receiving, so typNone leaves the third clear.
                    If a.blnOptional Then
                        flgGroupCode = SetupGroupFlag(False, False, False, False, True)
                    Else
                        flgGroupCode = SetupGroupFlag(False, True, _
                                           a.blnType = Coordination.Appendix5.typInterference.typCausing OrElse _
                                           a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                           False, False)
                    End If

                    ' This is the victim group's average frequency in MHz divided by 1000 and
                    ' floored, which gives whole GHz. For example, an average of 11700.5 MHz
                    ' becomes 11.7005, and Floor then gives 11.
                    Dim curFreq As Integer = Convert.ToInt32(Floor(curV_Group.Freq.Average(Frequency.enumType.MHz) / 1000))
                    ' The group row is keyed by the victim group's ID and its parent's name and
                    ' direction, and it is skipped when the group has no ID.
                    If curV_Group.GroupID.HasValue Then
                        AddToGroupLevelData(item_type, curV_Group.Parent.Name, curV_Group.Parent.Direction, _
                                            curV_Group.GroupID.Value, curFreq, flgGroupCode)
                    End If
                End If
            End With
        End If
    End Sub

    ' Fired when 9.7 is ok under R47 (Appendix 8 - Case 1 - Downlink)
    Private Sub ap5_No9_7_AP8_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_Downlink
        If TypeOf (e.Data) Is Coordination.Appendix5.Data9_7 AndAlso _
            TypeOf (e.Result) Is Coordination.Appendix8.ResultCaseI_Downlink Then
            Dim ap8 As Coordination.Appendix8.ResultCaseI_Downlink = e.Result
            Dim a As Coordination.Appendix5.Data9_7 = e.Data

            With ap8
                If curItemTag IsNot Nothing Then
                    Dim curI_Group As Coordination.Data.cGroupData = Nothing
                    Dim curV_Group As Coordination.Data.cGroupData = Nothing
                    ' In the downlink case the victim side is the parent of the earth-station
                    ' object vES, not a group held directly on the result. typNone again follows
                    ' typReceiving.
                    Select Case a.blnType
                        Case Coordination.Appendix5.typInterference.typCausing
                            curI_Group = .iEmiss.Parent
                            curV_Group = .vES.Parent
                        Case Coordination.Appendix5.typInterference.typReceiving, Coordination.Appendix5.typInterference.typNone
                            curI_Group = .vES.Parent
                            curV_Group = .iEmiss.Parent
                    End Select
                    ' The provision starts as No9_7 and becomes Subsequent_finding under the
                    ' "CR/E" tag.
                    Dim item_type As New Coordination.Space_Coordination_Provision( _
                        Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)

                    If ap5.Tag IsNot Nothing AndAlso ap5.Tag.ToString = "CR/E" Then
                        item_type = New Coordination.Space_Coordination_Provision( _
                            Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Subsequent_finding)
                    End If

                    'record data on the tables.
                    ' Summary 
                    Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode
                    ' Here the optional flag set needs two things: blnOptional must be true, and
                    ' the provision must not be No9_41. Otherwise the required flag set is used.
                    If a.blnOptional AndAlso item_type.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                        flgSummaryCode = SetupSummaryFlag(False, False, True)
                    Else
                        flgSummaryCode = SetupSummaryFlag(False, True, False)
                    End If
                    ' The direction comes from the interfering group's parent, as in the other
                    ' Appendix 8 handlers.
                    AddToSummaryData(item_type, "", a.freq, curI_Group.Parent.Direction, a.blnOptional, flgSummaryCode)

                    ' Notice Data 
                    Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = Nothing
                    ' This uses the same optional test as the summary, including the No9_41
                    ' exclusion. The required branch marks causing or receiving through the third
                    ' and fourth arguments.
                    If a.blnOptional AndAlso item_type.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                        flgNoticeCode = SetupNoticeFlag(False, False, False, False, False, True)
                    Else
                        flgNoticeCode = SetupNoticeFlag(False, True, _
                                            a.blnType = Coordination.Appendix5.typInterference.typCausing, _
                                            a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                            False, False)
                    End If
                    ' The notice row is written only when the interfering side's notice has an ID.
                    If curI_Group.Parent.Parent.NoticeID.HasValue Then
                        AddToNoticeLevelData(item_type, curI_Group.Parent.Parent.NoticeID.Value, flgNoticeCode)
                    End If

                    'Group Data 
                    Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = Nothing
                    ' For a required finding the third group flag argument is set for causing or
                    ' receiving, but not for typNone.
                    If a.blnOptional AndAlso item_type.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                        flgGroupCode = SetupGroupFlag(False, False, False, False, True)
                    Else
                        flgGroupCode = SetupGroupFlag(False, True, _
                                           a.blnType = Coordination.Appendix5.typInterference.typCausing OrElse _
                                           a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                           False, False)
                    End If
                    ' The result is floored to whole GHz from the victim group's mean frequency in
                    ' MHz; for example, 3625 MHz gives 3.
                    Dim curFreq As Integer = Convert.ToInt32(Floor(curV_Group.Freq.Average(Frequency.enumType.MHz) / 1000))
                    ' The group row uses the victim group's ID, name and direction.
                    If curV_Group.GroupID.HasValue Then
                        AddToGroupLevelData(item_type, curV_Group.Parent.Name, curV_Group.Parent.Direction, _
                                            curV_Group.GroupID.Value, curFreq, flgGroupCode)
                    End If
                End If
            End With
        End If
    End Sub
    ' Fired when 9.7 is ok under R47 (Appendix 8 - Case 1 - Uplink)
    Private Sub ap5_No9_7_AP8_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_Uplink
        If TypeOf (e.Data) Is Coordination.Appendix5.Data9_7 AndAlso _
            TypeOf (e.Result) Is Coordination.Appendix8.ResultCaseI_Uplink Then
            Dim ap8 As Coordination.Appendix8.ResultCaseI_Uplink = e.Result
            Dim a As Coordination.Appendix5.Data9_7 = e.Data

            With ap8
                If curItemTag IsNot Nothing Then
                    Dim curI_Group As Coordination.Data.cGroupData = Nothing
                    Dim curV_Group As Coordination.Data.cGroupData = Nothing
                    ' typReceiving and typNone have separate cases here, but they assign the
                    ' groups the same way: vGroup is the interferer and the emission's group is
                    ' the victim.
                    Select Case a.blnType
                        Case Coordination.Appendix5.typInterference.typCausing
                            curI_Group = .iEmiss.Parent
                            curV_Group = .vGroup
                        Case Coordination.Appendix5.typInterference.typReceiving
                            curI_Group = .vGroup
                            curV_Group = .iEmiss.Parent
                        Case Coordination.Appendix5.typInterference.typNone
                            curI_Group = .vGroup
                            curV_Group = .iEmiss.Parent
                    End Select
                    ' The provision is No9_7, switched to Subsequent_finding when ap5.Tag is
                    ' "CR/E".
                    Dim item_type As New Coordination.Space_Coordination_Provision( _
                       Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)
                    If ap5.Tag IsNot Nothing AndAlso ap5.Tag.ToString = "CR/E" Then
                        item_type = New Coordination.Space_Coordination_Provision( _
                            Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Subsequent_finding)
                    End If

                    ' record data on the tables.
                    ' Summary 
                    Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode
                    ' The optional flags apply only when blnOptional is set and the provision is
                    ' not No9_41, the same test as in the downlink handler.
                    If a.blnOptional AndAlso item_type.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                        flgSummaryCode = SetupSummaryFlag(False, False, True)
                    Else
                        flgSummaryCode = SetupSummaryFlag(False, True, False)
                    End If
                    ' The summary is recorded against the interfering group's parent direction.
                    AddToSummaryData(item_type, "", a.freq, curI_Group.Parent.Direction, a.blnOptional, flgSummaryCode)

                    ' Notice Data 
                    Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = Nothing
                    ' An optional finding sets only the last notice argument; otherwise the
                    ' causing or receiving role is encoded in the third and fourth arguments.
                    If a.blnOptional AndAlso item_type.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                        flgNoticeCode = SetupNoticeFlag(False, False, False, False, False, True)
                    Else
                        flgNoticeCode = SetupNoticeFlag(False, True, _
                                            a.blnType = Coordination.Appendix5.typInterference.typCausing, _
                                            a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                            False, False)
                    End If
                    ' The notice row is written only when a NoticeID exists on the interfering
                    ' side.
                    If curI_Group.Parent.Parent.NoticeID.HasValue Then
                        AddToNoticeLevelData(item_type, curI_Group.Parent.Parent.NoticeID.Value, flgNoticeCode)
                    End If

                    'Group Data 
                    Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = Nothing
                    ' For a required finding, causing or receiving sets the third group argument.
                    If a.blnOptional AndAlso item_type.Data <> Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_41 Then
                        flgGroupCode = SetupGroupFlag(False, False, False, False, True)
                    Else
                        flgGroupCode = SetupGroupFlag(False, True, _
                                           a.blnType = Coordination.Appendix5.typInterference.typCausing OrElse _
                                           a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                           False, False)
                    End If
                    ' The victim group's mean frequency is truncated to whole GHz; for example,
                    ' 14250 MHz gives 14.
                    Dim curFreq As Integer = Convert.ToInt32(Floor(curV_Group.Freq.Average(Frequency.enumType.MHz) / 1000))
                    If curV_Group.GroupID.HasValue Then
                        AddToGroupLevelData(item_type, curV_Group.Parent.Name, curV_Group.Parent.Direction, _
                                            curV_Group.GroupID.Value, curFreq, flgGroupCode)
                    End If
                End If
            End With
        End If
    End Sub

    ' Fired when 9.7 is ok under Res 9.36
    Private Sub ap5_No9_7_Arc(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_7_Arc
        ' This event carries the groups directly on e.vGroup and e.iGroup rather than in an
        ' Appendix 8 result, so only the data type is checked.
        If TypeOf (e.Data) Is Coordination.Appendix5.Data9_7 Then
            Dim a As Coordination.Appendix5.Data9_7 = e.Data
            If curItemTag IsNot Nothing Then
                Dim item_type As New Coordination.Space_Coordination_Provision( _
                   Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)

                ' The "CR/E" tag switches the provision to Subsequent_finding, as in the Appendix
                ' 8 handlers.
                If ap5.Tag IsNot Nothing AndAlso ap5.Tag.ToString = "CR/E" Then
                    item_type = New Coordination.Space_Coordination_Provision( _
                        Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Subsequent_finding)
                End If
                'Summary 
                ' record data on the tables.
                ' Summary 
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' The summary row is always recorded as non-optional, both through the False
                ' argument and through the required flag set, whatever a.blnOptional says. Its
                ' direction comes from e.vGroup.
                AddToSummaryData(item_type, "", a.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)

                ' Notice Data 
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, True, a.blnOptional)
                ' In this handler the notice row is keyed from e.vGroup's grandparent. The fifth
                ' notice argument is always set, and a.blnOptional is passed through as the sixth.
                If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(item_type, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If

                'Group Data 
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, True, a.blnOptional)
                ' The group row here is built from e.iGroup, not the victim group, and its GHz
                ' value is floored from that group's mean MHz. The fourth group argument is always
                ' set, and the fifth carries blnOptional.
                Dim curFreq As Integer = Convert.ToInt32(Floor(e.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000))
                ' This is skipped when e.iGroup has no GroupID.
                If e.iGroup.GroupID.HasValue Then
                    AddToGroupLevelData(item_type, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, _
                                        e.iGroup.GroupID.Value, curFreq, flgGroupCode)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' This handles the ap5.No9_7_FO event. It records the same three rows as the arc handler, with
    ''' a different flag pattern: for the notice flags the fifth argument stays False, and for the
    ''' group flags the third argument is set instead of the fourth.
    ''' </summary>
    Private Sub ap5_No9_7_FO(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupResultEventArgs) Handles ap5.No9_7_FO
        If TypeOf (e.Data) Is Coordination.Appendix5.Data9_7 Then
            Dim a As Coordination.Appendix5.Data9_7 = e.Data
            If curItemTag IsNot Nothing Then
                Dim item_type As New Coordination.Space_Coordination_Provision( _
                   Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)

                ' The "CR/E" tag turns the provision into Subsequent_finding.
                If ap5.Tag IsNot Nothing AndAlso ap5.Tag.ToString = "CR/E" Then
                    item_type = New Coordination.Space_Coordination_Provision( _
                        Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Subsequent_finding)
                End If
                'Summary 
                ' record data on the tables.
                ' Summary 
                Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
                ' The summary is always written as non-optional, with the direction taken from
                ' e.vGroup's parent.
                AddToSummaryData(item_type, "", a.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)

                ' Notice Data 
                Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, a.blnOptional)
                ' The notice row comes from e.vGroup's notice; the second notice argument is set
                ' and blnOptional goes in the sixth position.
                If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(item_type, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
                End If

                'Group Data 
                Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, a.blnOptional)
                ' The group row describes e.iGroup, with its average frequency floored to whole
                ' GHz; for example, 6175 MHz gives 6.
                Dim curFreq As Integer = Convert.ToInt32(Floor(e.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000))
                If e.iGroup.GroupID.HasValue Then
                    AddToGroupLevelData(item_type, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, _
                                        e.iGroup.GroupID.Value, curFreq, flgGroupCode)
                End If
            End If
        End If
    End Sub

    ' Fired when 9.7 is ok under R554
    Private Sub ap5_No9_7_Res554(ByVal sender As Object, ByVal e As Coordination.Appendix5.Res554ResultEventArgs) Handles ap5.No9_7_Res554
        ' The Res 554 handler has no type guard on the event data and no "CR/E" check, so its rows
        ' are always filed under No9_7.
        If curItemTag IsNot Nothing Then
            Dim item_type As New Coordination.Space_Coordination_Provision( _
                   Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)

            'Summary 
            ' record data on the tables.
            ' Summary 
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' The frequency is read from e.Data.freq without a cast, and the summary is written as
            ' non-optional.
            AddToSummaryData(item_type, "", e.Data.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)

            ' Notice Data 
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, True, False, False)
            ' The fourth notice argument is set here together with the second, and the notice
            ' comes from e.vGroup.
            If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(item_type, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If

            'Group Data 
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' The group row is built from e.iGroup, with only the second group argument set, and
            ' its frequency is floored to whole GHz.
            Dim curFreq As Integer = Convert.ToInt32(Floor(e.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000))
            If e.iGroup.GroupID.HasValue Then
                AddToGroupLevelData(item_type, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, _
                                    e.iGroup.GroupID.Value, curFreq, flgGroupCode)
            End If

        End If

    End Sub

    Private Sub ap5_No9_7_AP8_CaseI_Overall(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_CaseI_Overall
        If TypeOf (e.Data) Is Coordination.Appendix5.Data9_7 AndAlso _
            TypeOf (e.Result) Is Coordination.Appendix8.ResultOverall_CaseI Then
            Dim ap8 As Coordination.Appendix8.ResultOverall_CaseI = e.Result
            Dim a As Coordination.Appendix5.Data9_7 = e.Data

            With ap8
                If curItemTag IsNot Nothing Then
                    Dim curI_Group As Coordination.Data.cGroupData = Nothing
                    Dim curV_Group As Coordination.Data.cGroupData = Nothing
                    Dim item_type As Coordination.Space_Coordination_Provision

                    ' If dirGenerated is neither Downlink nor Uplink, the groups stay Nothing and
                    ' the first .Parent access below fails.
                    Select Case .dirGenerated
                        Case FilingData.BeamData.typEmissionDirection.Downlink
                            Select Case a.blnType
                                Case Coordination.Appendix5.typInterference.typCausing
                                    curI_Group = .objDown.iEmiss.Parent
                                    curV_Group = .objDown.vES.Parent
                                Case Coordination.Appendix5.typInterference.typReceiving, Coordination.Appendix5.typInterference.typNone
                                    curI_Group = .objDown.vES.Parent
                                    curV_Group = .objDown.iEmiss.Parent
                            End Select

                        Case FilingData.BeamData.typEmissionDirection.Uplink
                            Select Case a.blnType
                                Case Coordination.Appendix5.typInterference.typCausing
                                    curI_Group = .objUp.iEmiss.Parent
                                    curV_Group = .objUp.vGroup
                                Case Coordination.Appendix5.typInterference.typReceiving
                                    curI_Group = .objUp.vGroup
                                    curV_Group = .objUp.iEmiss.Parent
                                Case Coordination.Appendix5.typInterference.typNone
                                    curI_Group = .objUp.vGroup
                                    curV_Group = .objUp.iEmiss.Parent
                            End Select
                    End Select

                    item_type = New Coordination.Space_Coordination_Provision( _
                       Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)
                    ' The provision becomes Subsequent_finding when ap5.Tag is "CR/E".
                    If ap5.Tag IsNot Nothing AndAlso ap5.Tag.ToString = "CR/E" Then
                        item_type = New Coordination.Space_Coordination_Provision( _
                            Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Subsequent_finding)
                    End If

                    'record data on the tables.
                    ' Summary 
                    Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode
                    ' Unlike the separate downlink and uplink handlers, this optional test has no
                    ' No9_41 exclusion; blnOptional alone chooses the flag set.
                    If a.blnOptional Then
                        flgSummaryCode = SetupSummaryFlag(False, False, True)
                    Else
                        flgSummaryCode = SetupSummaryFlag(False, True, False)
                    End If
                    ' The summary direction comes from whichever interfering group the
                    ' dirGenerated branch selected.
                    AddToSummaryData(item_type, "", a.freq, curI_Group.Parent.Direction, a.blnOptional, flgSummaryCode)

                    ' Notice Data 
                    Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = Nothing
                    ' An optional finding sets only the last notice argument; a required one
                    ' encodes causing or receiving in the third and fourth.
                    If a.blnOptional Then
                        flgNoticeCode = SetupNoticeFlag(False, False, False, False, False, True)
                    Else
                        flgNoticeCode = SetupNoticeFlag(False, True, _
                                            a.blnType = Coordination.Appendix5.typInterference.typCausing, _
                                            a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                            False, False)
                    End If
                    ' The notice row is written only when the selected interfering side's notice
                    ' has an ID.
                    If curI_Group.Parent.Parent.NoticeID.HasValue Then
                        AddToNoticeLevelData(item_type, curI_Group.Parent.Parent.NoticeID.Value, flgNoticeCode)
                    End If

                    'Group Data 
                    Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = Nothing
                    ' The optional group flags set only the fifth argument. For a required
                    ' finding, the third argument is set for causing or receiving.
                    If a.blnOptional Then
                        flgGroupCode = SetupGroupFlag(False, False, False, False, True)
                    Else
                        flgGroupCode = SetupGroupFlag(False, True, _
                                           a.blnType = Coordination.Appendix5.typInterference.typCausing OrElse _
                                           a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                           False, False)
                    End If

                    ' The victim group's average MHz is divided by 1000 and floored; for example,
                    ' 19950 MHz gives 19.
                    Dim curFreq As Integer = Convert.ToInt32(Floor(curV_Group.Freq.Average(Frequency.enumType.MHz) / 1000))
                    If curV_Group.GroupID.HasValue Then
                        AddToGroupLevelData(item_type, curV_Group.Parent.Name, curV_Group.Parent.Direction, _
                                            curV_Group.GroupID.Value, curFreq, flgGroupCode)
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' This handles the overall Case II result, whose single obj part is handled the same way as
    ''' the plain Case II handler, through .obj instead of directly.
    ''' </summary>
    Private Sub ap5_No9_7_AP8_CaseII_Overall(ByVal sender As Object, ByVal e As Coordination.Appendix5.AP8ResultEventArgs) Handles ap5.No9_7_AP8_CaseII_Overall
        If TypeOf (e.Data) Is Coordination.Appendix5.Data9_7 AndAlso _
            TypeOf (e.Result) Is Coordination.Appendix8.ResultOverall_CaseII Then
            Dim ap8 As Coordination.Appendix8.ResultOverall_CaseII = e.Result
            Dim a As Coordination.Appendix5.Data9_7 = e.Data

            With ap8
                If curItemTag IsNot Nothing Then
                    Dim curI_Group As Coordination.Data.cGroupData = Nothing
                    Dim curV_Group As Coordination.Data.cGroupData = Nothing
                    Dim item_type As Coordination.Space_Coordination_Provision

                    ' When the filing is causing, obj's emission group is the interferer; for
                    ' typReceiving and typNone, obj's vGroup is.
                    Select Case a.blnType
                        Case Coordination.Appendix5.typInterference.typCausing
                            curI_Group = .obj.iEmiss.Parent
                            curV_Group = .obj.vGroup
                        Case Coordination.Appendix5.typInterference.typReceiving, Coordination.Appendix5.typInterference.typNone
                            curI_Group = .obj.vGroup
                            curV_Group = .obj.iEmiss.Parent
                    End Select

                    item_type = New Coordination.Space_Coordination_Provision( _
                       Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7)
                    ' The "CR/E" tag switches the provision to Subsequent_finding.
                    If ap5.Tag IsNot Nothing AndAlso ap5.Tag.ToString = "CR/E" Then
                        item_type = New Coordination.Space_Coordination_Provision( _
                            Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.Subsequent_finding)
                    End If

                    'record data on the tables.
                    ' Summary 
                    Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode
                    ' There is no No9_41 exclusion here; blnOptional alone picks the optional flag
                    ' set.
                    If a.blnOptional Then
                        flgSummaryCode = SetupSummaryFlag(False, False, True)
                    Else
                        flgSummaryCode = SetupSummaryFlag(False, True, False)
                    End If
                    ' The summary is recorded with the interfering group's parent direction and
                    ' the blnOptional value.
                    AddToSummaryData(item_type, "", a.freq, curI_Group.Parent.Direction, a.blnOptional, flgSummaryCode)

                    ' Notice Data 
                    Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = Nothing
                    ' An optional finding sets only the sixth notice argument; otherwise the role
                    ' sets the third or fourth.
                    If a.blnOptional Then
                        flgNoticeCode = SetupNoticeFlag(False, False, False, False, False, True)
                    Else
                        flgNoticeCode = SetupNoticeFlag(False, True, _
                                            a.blnType = Coordination.Appendix5.typInterference.typCausing, _
                                            a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                            False, False)
                    End If
                    ' The notice row needs a NoticeID on the interfering group's grandparent.
                    If curI_Group.Parent.Parent.NoticeID.HasValue Then
                        AddToNoticeLevelData(item_type, curI_Group.Parent.Parent.NoticeID.Value, flgNoticeCode)
                    End If

                    'Group Data 
                    Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = Nothing
                    ' For a required finding, causing or receiving sets the third group argument;
                    ' typNone leaves it clear.
                    If a.blnOptional Then
                        flgGroupCode = SetupGroupFlag(False, False, False, False, True)
                    Else
                        flgGroupCode = SetupGroupFlag(False, True, _
                                           a.blnType = Coordination.Appendix5.typInterference.typCausing OrElse _
                                           a.blnType = Coordination.Appendix5.typInterference.typReceiving, _
                                           False, False)
                    End If

                    ' The victim group's frequency is converted to whole GHz by flooring MHz
                    ' divided by 1000.
                    Dim curFreq As Integer = Convert.ToInt32(Floor(curV_Group.Freq.Average(Frequency.enumType.MHz) / 1000))
                    If curV_Group.GroupID.HasValue Then
                        AddToGroupLevelData(item_type, curV_Group.Parent.Name, curV_Group.Parent.Direction, _
                                            curV_Group.GroupID.Value, curFreq, flgGroupCode)
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' This handles ap5.No9_7A, filing rows under the No9_7A provision. It has no "CR/E" switch and
    ''' no optional path.
    ''' </summary>
    Private Sub ap5_No9_7A(ByVal sender As Object, ByVal e As Coordination.Appendix5.Group2ResultEventArgs) Handles ap5.No9_7A
        If curItemTag IsNot Nothing Then
            Dim item_type As New Coordination.Space_Coordination_Provision( _
                Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7A)

            'Summary 
            ' record data on the tables.
            ' Summary 
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' The frequency comes straight from e.freq, and the direction comes from e.vGroup's
            ' parent.
            AddToSummaryData(item_type, "", e.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)

            ' Notice Data ....
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, True, False, False, False) 'no9_7_A
            ' The notice flags set the second and third arguments, and the notice is taken from
            ' e.vGroup.
            If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(item_type, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If

            'Group Data 
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' The group row describes e.iGroup, with only the second group argument set; its mean
            ' MHz is floored to whole GHz.
            Dim curFreq As Integer = Convert.ToInt32(Floor(e.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000))
            If e.iGroup.GroupID.HasValue Then
                AddToGroupLevelData(item_type, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, _
                                    e.iGroup.GroupID.Value, curFreq, flgGroupCode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handles ap5.No9_7B and mirrors the No9_7A handler. The only difference is that the
    ''' notice flags set the fourth argument instead of the third.
    ''' </summary>
    Private Sub ap5_No9_7B(ByVal sender As Object, ByVal e As Coordination.Appendix5.Group2ResultEventArgs) Handles ap5.No9_7B
        If curItemTag IsNot Nothing Then
            Dim item_type As New Coordination.Space_Coordination_Provision( _
                Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_7B)

            'Summary 
            ' record data on the tables.
            ' Summary 
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' The summary is always non-optional and uses e.freq and e.vGroup's parent direction.
            AddToSummaryData(item_type, "", e.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)

            ' Notice Data ....
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, True, False, False) ' No9_7_B
            ' The notice row is added only when e.vGroup's notice has an ID.
            If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(item_type, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If

            'Group Data 
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' e.iGroup's average frequency is floored to whole GHz; for example, 2499.9 MHz gives
            ' 2.
            Dim curFreq As Integer = Convert.ToInt32(Floor(e.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000))
            If e.iGroup.GroupID.HasValue Then
                AddToGroupLevelData(item_type, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, _
                                    e.iGroup.GroupID.Value, curFreq, flgGroupCode)
            End If

        End If

    End Sub


    ''' <summary>
    ''' This handles ap5.No9_12 under the No9_12 provision. Its notice flag set has only the second
    ''' argument True, so it marks neither causing nor receiving.
    ''' </summary>
    Private Sub ap5_No9_12(ByVal sender As Object, ByVal e As Coordination.Appendix5.GroupExResultEventArgs) Handles ap5.No9_12
        If curItemTag IsNot Nothing Then
            Dim item_type As New Coordination.Space_Coordination_Provision( _
                Coordination.Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_12)

            'Summary 
            ' record data on the tables.
            ' Summary 
            Dim flgSummaryCode As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)
            ' The summary row is non-optional and uses e.freq and e.vGroup's parent direction.
            AddToSummaryData(item_type, "", e.freq, e.vGroup.Parent.Direction, False, flgSummaryCode)
            ' Notice Data ....
            Dim flgNoticeCode As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
            ' The notice row comes from e.vGroup's grandparent and is skipped without a NoticeID.
            If e.vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(item_type, e.vGroup.Parent.Parent.NoticeID.Value, flgNoticeCode)
            End If
            'Group Data 
            Dim flgGroupCode As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, False, False, False)
            ' The group row is built from e.iGroup, with its mean frequency floored to whole GHz,
            ' and it is written only when that group has an ID.
            Dim curFreq As Integer = Convert.ToInt32(Floor(e.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000))
            If e.iGroup.GroupID.HasValue Then
                AddToGroupLevelData(item_type, e.iGroup.Parent.Name, e.iGroup.Parent.Direction, _
                                    e.iGroup.GroupID.Value, curFreq, flgGroupCode)
            End If
        End If
    End Sub

#End Region

End Class
