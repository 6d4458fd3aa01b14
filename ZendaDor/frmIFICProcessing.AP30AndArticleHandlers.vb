' Turns results raised by the coordination engines for Appendices 30, 30A and 30B and for Articles
' 9.52.1, 11.28.1 and 23.13B into rows of the form's summary, notice-level and group-level (or SA
' group-level) tables, and passes each engine's errors, warnings and messages to the shared
' message list. A calculation handler ignores the event when curItemTag is Nothing, and most also
' drop results of an unexpected type. It then picks a provision, builds flag codes with
' SetupSummaryFlag, SetupNoticeFlag and SetupGroupFlag, and calls the AddTo methods in summary,
' then notice, then group order where each applies. Notice and group rows are written only when
' the relevant nullable ID has a value. InitObject bundles setup data with list, message and
' panel-visibility state in one serializable object.
Imports ZendaDor.Coordination
Imports ZendaDor.Coordination.Data
Imports ZendaDor.ITU_R_1460
Imports ZendaDor.IFIC_Processing.ProcessingSettings.enumTypeOfStudy

Partial Public Class frmIFICProcessing
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Serializable bundle of the setup data plus optional list-view contents, message items and
    ''' three panel-visibility switches. Because the class is marked Serializable, every field's
    ''' type must also be serializable for an instance to round-trip.
    ''' </summary>
    <Serializable()> _
    Public Class InitObject
        ''' <summary>
        ''' Set by both constructors; nothing here checks it for Nothing.
        ''' </summary>
        Public objData As IFIC_Processing.IFICSetupData
        ''' <summary>
        ''' Stays Nothing when the one-argument constructor is used.
        ''' </summary>
        Public objListData As ListViewData = Nothing
        ''' <summary>
        ''' Starts as an empty list, so users of the short constructor can add items at once; the
        ''' long constructor replaces it with whatever list reference is passed, Nothing included.
        ''' </summary>
        Public objMessageData As New List(Of ctrlMessageList.Item)
        ''' <summary>
        ''' The three visibility switches default to True, so the short constructor shows contents,
        ''' results and the message list.
        ''' </summary>
        Public blnShowContents As Boolean = True
        Public blnShowResults As Boolean = True
        Public blnShowMessageList As Boolean = True
        ''' <summary>
        ''' Sets only the setup data; every other field keeps its declared default.
        ''' </summary>
        Sub New(ByVal _objData As IFIC_Processing.IFICSetupData)
            objData = _objData
        End Sub
        ''' <summary>
        ''' Sets all six fields from its arguments. The message list is stored by reference, so
        ''' later changes to the caller's list show through this object.
        ''' </summary>
        Sub New(ByVal _objData As IFIC_Processing.IFICSetupData, ByVal _objListData As ListViewData, ByVal _objMessageData As List(Of ctrlMessageList.Item), ByVal _blnShowContents As Boolean, ByVal _blnShowResults As Boolean, ByVal _blnShowMessageList As Boolean)
            objData = _objData
            objListData = _objListData
            objMessageData = _objMessageData
            blnShowContents = _blnShowContents
            blnShowResults = _blnShowResults
            blnShowMessageList = _blnShowMessageList
        End Sub
    End Class

#Region "Appendix30.4"
    ''' <summary>
    ''' Adds an Appendix 30 Annex 4 message to the shared list as a message-type item, with the text
    ''' of e.Data.ToStringWithChildren as its detail.
    ''' </summary>
    Private Sub ap30_a4_MessageOccurred(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30_a4.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, Nothing, e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Same as the message handler but adds a warning-type item.
    ''' </summary>
    Private Sub ap30_a4_WarningOccurred(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30_a4.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, Nothing, e.Data.ToStringWithChildren())
    End Sub
#End Region

#Region "Appendix30A.1"
    Private Sub ap30a_a1_PerformedCalculation_CaseI_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex1.AP8ResultEventArgs) Handles ap30a_a1.PerformedCalculation_CaseI_Downlink
        ' With no current item tag the result is ignored and no table changes.
        If curItemTag Is Nothing Then Exit Sub
        ' A result of any other type falls through, and nothing is recorded.
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Downlink = e.Result

            Dim vGroup As cGroupData = res.vES.Parent
            Dim iGroup = res.iEmiss.Parent

            Dim freqRange As Frequencies = res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq)

            ' Annex 1 takes the provision from the event data, unlike the Annex 4 handlers below.
            Dim coordType As Space_Coordination_Provision = e.Data.provision

            ' Only the second of the three summary flags is set. Every appendix handler in this
            ' file uses the same pattern.
            Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

            ' Empty country text and False in the fifth argument; the direction comes from the
            ' victim group's parent.
            AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)

            ' Only the second of the six notice flags is set. The Annex 4 handlers also set the
            ' fourth.
            Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)

            ' Two Parent steps up from the victim group reach the object that holds the nullable
            ' NoticeID. Without a value, no notice-level row is added.
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
            End If

            ' Sets the second and third of the five group flags.
            Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            ' The band number is the whole-GHz part of the interfering group's mean frequency. A
            ' mean of 12450 MHz gives 12.45, which floors to 12. Math.Floor matters here because a
            ' plain Integer conversion in Visual Basic rounds, turning 12.7 into 13.
            Dim curFreq As Integer = Math.Floor(iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

            ' The group-level row is keyed by the interfering group's ID and by its parent's name
            ' and direction, so the row is skipped when the ID is missing.
            If iGroup.GroupID.HasValue Then
                AddToGroupLevelData(coordType, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, curFreq, glflags)
            End If
        End If
    End Sub

    Private Sub ap30a_a1_PerformedCalculation_CaseI_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex1.AP8ResultEventArgs) Handles ap30a_a1.PerformedCalculation_CaseI_Uplink
        If curItemTag Is Nothing Then Exit Sub
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Uplink = e.Result

            Dim vGroup As cGroupData = res.vGroup
            Dim iGroup = res.iEmiss.Parent

            ' Overlap of the victim group's and the interfering group's frequencies, as in the
            ' downlink case.
            Dim freqRange As Frequencies = res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq)

            Dim coordType As Space_Coordination_Provision = e.Data.provision

            Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

            AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)
            Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)

            ' Same notice lookup through the victim group's grandparent.
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
            End If

            Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            ' Same GHz flooring of the interfering group's mean frequency; for example, 11950 MHz
            ' gives 11.
            Dim curFreq As Integer = Math.Floor(iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

            If iGroup.GroupID.HasValue Then
                AddToGroupLevelData(coordType, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, curFreq, glflags)
            End If
        End If
    End Sub

    Private Sub ap30a_a1_PerformedCalculation_CaseII(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex1.AP8ResultEventArgs) Handles ap30a_a1.PerformedCalculation_CaseII
        If curItemTag Is Nothing Then Exit Sub
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then
            Dim res As Coordination.Appendix8.ResultCaseII = e.Result

            Dim vGroup As cGroupData = res.vGroup
            Dim iGroup = res.iEmiss.Parent

            Dim freqRange As Frequencies = res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq)

            Dim coordType As Space_Coordination_Provision = e.Data.provision

            Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

            AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)

            Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)

            ' A notice row is written only when the victim group's grandparent has a NoticeID.
            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
            End If

            Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            ' Band number of the interfering group, floored to whole GHz.
            Dim curFreq As Integer = Math.Floor(iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

            If iGroup.GroupID.HasValue Then
                AddToGroupLevelData(coordType, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, curFreq, glflags)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Annex 1 engine's errors, messages and warnings go to the message list with the matching
    ''' item type. The third argument is left out, so it takes its declared default.
    ''' </summary>
    Private Sub ap30a_a1_ErrorOccurred(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30a_a1.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    Private Sub ap30a_a1_MessageOccurred(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30a_a1.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    Private Sub ap30a_a1_WarningOccurred(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30a_a1.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub
#End Region

#Region "Appendix30A.4"
    Private Sub ap30a_a4_PerformedCalculation_CaseI_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseI_Downlink
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Downlink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Downlink = e.Result
            ' Here the tag check sits inside the type check. The outcome matches Annex 1, since
            ' failing either test leaves the tables untouched.
            If curItemTag Is Nothing Then Exit Sub

            Dim vGroup As cGroupData = res.vES.Parent
            Dim iGroup = res.iEmiss.Parent

            Dim freqRange As Frequencies = res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq)

            ' Annex 4 always records under provision AP30A7_1 rather than the provision carried in the
            ' event data.
            Dim coordType As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A7_1)
            Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

            AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)

            ' Sets the second and fourth notice flags. Besides the provision, this is how notice
            ' rows from the two annexes differ.
            Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, True, False, False)

            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
            End If

            Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            ' Whole-GHz band of the interfering group, as in the other handlers.
            Dim curFreq As Integer = Math.Floor(iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

            If iGroup.GroupID.HasValue Then
                AddToGroupLevelData(coordType, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, curFreq, glflags)
            End If
        End If
    End Sub

    Private Sub ap30a_a4_PerformedCalculation_CaseI_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseI_Uplink
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseI_Uplink Then
            Dim res As Coordination.Appendix8.ResultCaseI_Uplink = e.Result
            If curItemTag Is Nothing Then Exit Sub

            Dim vGroup As cGroupData = res.vGroup
            Dim iGroup = res.iEmiss.Parent

            Dim freqRange As Frequencies = res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq)
            ' Fixed provision AP30A7_1, as in the Annex 4 downlink handler.
            Dim coordType As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A7_1)
            Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

            AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)
            ' Same extra fourth notice flag as the Annex 4 downlink handler.
            Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, True, False, False)

            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
            End If

            Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            Dim curFreq As Integer = Math.Floor(iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

            If iGroup.GroupID.HasValue Then
                AddToGroupLevelData(coordType, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, curFreq, glflags)
            End If
        End If
    End Sub

    Private Sub ap30a_a4_PerformedCalculation_CaseII(ByVal sender As Object, ByVal e As Coordination.Appendix30A_Annex4.AP8ResultEventArgs) Handles ap30a_a4.PerformedCalculation_CaseII
        If TypeOf e.Result Is Coordination.Appendix8.ResultCaseII Then
            Dim res As Coordination.Appendix8.ResultCaseII = e.Result
            If curItemTag Is Nothing Then Exit Sub

            Dim vGroup As cGroupData = res.vGroup
            Dim iGroup = res.iEmiss.Parent

            Dim freqRange As Frequencies = res.vGroup.Freq.Intersect(res.iEmiss.Parent.Freq)
            ' Fixed provision AP30A7_1, as in the Annex 4 downlink handler.
            Dim coordType As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30A7_1)
            Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

            AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)
            ' Second and fourth notice flags, as in the other Annex 4 handlers.
            Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, True, False, False)

            If vGroup.Parent.Parent.NoticeID.HasValue Then
                AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
            End If

            Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, True, True, False, False)
            Dim curFreq As Integer = Math.Floor(iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

            If iGroup.GroupID.HasValue Then
                AddToGroupLevelData(coordType, iGroup.Parent.Name, iGroup.Parent.Direction, iGroup.GroupID.Value, curFreq, glflags)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Errors from the Annex 4 engine become error items in the shared message list.
    ''' </summary>
    Private Sub ap30a_a4_ErrorOccured(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30a_a4.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Annex 4 messages become message items.
    ''' </summary>
    Private Sub ap30a_a4_MessageOccured(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30a_a4.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Annex 4 warnings become warning items.
    ''' </summary>
    Private Sub ap30a_a4_WarningOccured(ByVal sender As Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30a_a4.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub
#End Region

#Region "Appendix30B.4"
    ''' <summary>
    ''' Appendix 30B Annex 4 downlink is recorded only when the result's Pass is False and an item
    ''' tag is set. No group-level row is written here; an extra AP30B notice row carries the
    ''' degradation instead.
    ''' </summary>
    Private Sub ap30b_a4_PerformedCalculation_Downlink(ByVal sender As Object, ByVal e As Coordination.Appendix30B_Annex4.ResultEventArgs) Handles ap30b_a4.PerformedCalculation_Downlink
        If TypeOf e.Result Is Coordination.Appendix30B_Annex4.ResultDownlink Then
            Dim res As Coordination.Appendix30B_Annex4.ResultDownlink = e.Result
            ' Results with Pass True never reach the tables.
            If Not res.Pass AndAlso curItemTag IsNot Nothing Then
                Dim vGroup As cGroupData = res.vES.Parent
                Dim iGroup = res.iEmiss.Parent

                Dim freqRange As Frequencies = res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq)

                ' The provision comes from e.Prov on the event rather than from a data object.
                Dim coordType As Space_Coordination_Provision = e.Prov
                Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

                AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)

                Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)

                If vGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
                    ' The degradation goes in the first of the four value slots after the
                    ' provision. The uplink handler uses the third slot and the aggregate handler
                    ' the fourth; the rest are passed as Nothing.
                    AddToAP30BNoticeLevelData(vGroup.Parent.Parent.NoticeID.Value, coordType, res.Degradation, Nothing, Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uplink counterpart. The victim group is still reached through res.vES.Parent.
    ''' </summary>
    Private Sub ap30b_a4_PerformedCalculation_Uplink(ByVal sender As Object, ByVal e As Coordination.Appendix30B_Annex4.ResultEventArgs) Handles ap30b_a4.PerformedCalculation_Uplink
        If TypeOf e.Result Is Coordination.Appendix30B_Annex4.ResultUplink Then
            Dim res As Coordination.Appendix30B_Annex4.ResultUplink = e.Result
            If Not res.Pass AndAlso curItemTag IsNot Nothing Then
                Dim vGroup As cGroupData = res.vES.Parent
                Dim iGroup = res.iEmiss.Parent

                Dim freqRange As Frequencies = res.vES.Parent.Freq.Intersect(res.iEmiss.Parent.Freq)

                Dim coordType As Space_Coordination_Provision = e.Prov
                Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

                AddToSummaryData(coordType, "", freqRange, vGroup.Parent.Direction, False, flags)

                Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)

                If vGroup.Parent.Parent.NoticeID.HasValue Then
                    AddToNoticeLevelData(coordType, vGroup.Parent.Parent.NoticeID.Value, nlflags)
                    ' The degradation goes in the third value slot.
                    AddToAP30BNoticeLevelData(vGroup.Parent.Parent.NoticeID.Value, coordType, Nothing, Nothing, res.Degradation, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' An aggregate result may carry a downlink part, an uplink part or both, and each present part
    ''' gives its own summary row.
    ''' </summary>
    Private Sub ap30b_a4_PerformedCalculation_Aggregate(ByVal sender As Object, ByVal e As Coordination.Appendix30B_Annex4.ResultEventArgs) Handles ap30b_a4.PerformedCalculation_Aggregate
        If TypeOf e.Result Is Coordination.Appendix30B_Annex4.ResultAggregate Then
            Dim res As Coordination.Appendix30B_Annex4.ResultAggregate = e.Result
            If Not res.Pass AndAlso curItemTag IsNot Nothing Then
                Dim coordType As Space_Coordination_Provision = e.Prov
                Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

                If res.objDown IsNot Nothing Then
                    ' The summary frequency is the single overlap stored on the downlink part,
                    ' wrapped in a one-element Frequencies. The direction is fixed to downlink
                    ' rather than read from a group.
                    Dim freqRange As Frequencies = New Frequencies(New List(Of Frequency) From {res.objDown.freq.overlap}, False)
                    AddToSummaryData(coordType, "", freqRange, FilingData.BeamData.typEmissionDirection.Downlink, False, flags)
                End If

                If res.objUp IsNot Nothing Then
                    ' Same for the uplink part, with the direction fixed to uplink. When both
                    ' parts exist, the summary gets two rows under the same provision.
                    Dim freqRange As Frequencies = New Frequencies(New List(Of Frequency) From {res.objUp.freq.overlap}, False)
                    AddToSummaryData(coordType, "", freqRange, FilingData.BeamData.typEmissionDirection.Uplink, False, flags)
                End If

                Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, True, False, False, False, False)
                ' The notice ID comes from the downlink part when present, otherwise from the
                ' uplink part. Three Parent steps up from the victim emission reach the notice.
                Dim curNoticeID As Integer? = Nothing

                If res.objDown IsNot Nothing Then
                    curNoticeID = res.objDown.vEmiss.Parent.Parent.Parent.NoticeID
                Else
                    curNoticeID = res.objUp.vEmiss.Parent.Parent.Parent.NoticeID
                End If

                ' One notice-level row is written per aggregate result, even when both directions
                ' are present.
                If curNoticeID.HasValue Then
                    AddToNoticeLevelData(coordType, curNoticeID.Value, nlflags)
                End If

                If curNoticeID.HasValue Then
                    ' The degradation goes in the fourth value slot.
                    AddToAP30BNoticeLevelData(curNoticeID.Value, coordType, Nothing, Nothing, Nothing, res.Degradation)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Errors from the Appendix 30B Annex 4 engine become error items.
    ''' </summary>
    Private Sub ap30b_a4_ErrorOccurred(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30b_a4.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Messages become message items.
    ''' </summary>
    Private Sub ap30b_a4_MessageOccurred(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30b_a4.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Warnings become warning items.
    ''' </summary>
    Private Sub ap30b_a4_WarningOccurred(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30b_a4.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub
#End Region

#Region "Appendix30B.6.6"
    ''' <summary>
    ''' Provision AP30B_6_6 is fixed. The summary row is tagged with the affected country and uses the
    ''' whole group frequency, not an intersection. No notice-level entry is made.
    ''' </summary>
    Private Sub ap30b_66_PerformedCalculation(ByVal sender As Object, ByVal e As Coordination.Appendix30B_6_6.ResultEventArgs) Handles ap30b_66.PerformedCalculation
        ' Ignored when no item tag is set. This handler has no result-type check.
        If curItemTag Is Nothing Then Exit Sub

        Dim coordType As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.AP30B_6_6)
        Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, True, False)

        ' False in the fifth argument, as in the other appendix handlers.
        AddToSummaryData(coordType, e.Result.vCountry, e.Result.iGroup.Freq, e.Result.iGroup.Parent.Direction, False, flags)
        ' Whole-GHz band of the interfering group; for example, a mean of 11950 MHz gives 11.
        Dim curFreq As Integer = Math.Floor(e.Result.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

        ' SA group rows also carry the country and SANumber, need the group ID, and take no flag
        ' code.
        If e.Result.iGroup.GroupID.HasValue Then
            AddToSAGroupLevelData(coordType, e.Result.vCountry, e.Result.iGroup.Parent.Name, e.Result.iGroup.Parent.Direction, e.Result.iGroup.SANumber, e.Result.iGroup.GroupID.Value, curFreq)
        End If
    End Sub

    ''' <summary>
    ''' Errors from this engine go to the message list as error items.
    ''' </summary>
    Private Sub ap30b_66_ErrorOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30b_66.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Messages become message items.
    ''' </summary>
    Private Sub ap30b_66_MessageOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30b_66.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Warnings become warning items.
    ''' </summary>
    Private Sub ap30b_66_WarningOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles ap30b_66.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

#End Region

#Region "Article23.13B"
    ''' <summary>
    ''' Article 23.13B result, read from e.Data rather than from e.Result.
    ''' </summary>
    Private Sub art23_13B_PerformedCalculation(ByVal sender As Object, ByVal e As Coordination.Article23_13B.ResultEventArgs) Handles art23_13B.PerformedCalculation
        ' Ignored without a current item tag.
        If curItemTag Is Nothing Then Exit Sub

        ' Same steps as the 6.6 handler but with provision No23_13B. The summary uses the third flag
        ' instead of the second and passes True in the fifth argument.
        Dim coordType As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.No23_13B)
        Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, False, True)

        AddToSummaryData(coordType, e.Data.vCountry, e.Data.iGroup.Freq, e.Data.iGroup.Parent.Direction, True, flags)
        ' Band number as in the other handlers; a mean of 21500 MHz gives 21.
        Dim curFreq As Integer = Math.Floor(e.Data.iGroup.Freq.Average(Frequency.enumType.MHz) / 1000)

        ' No notice-level row is written. The SA group row, keyed by the interfering group ID, is
        ' the only entry besides the summary.
        If e.Data.iGroup.GroupID.HasValue Then
            AddToSAGroupLevelData(coordType, e.Data.vCountry, e.Data.iGroup.Parent.Name, e.Data.iGroup.Parent.Direction, e.Data.iGroup.SANumber, e.Data.iGroup.GroupID.Value, curFreq)
        End If
    End Sub

    ''' <summary>
    ''' Errors from the Article 23.13B engine become error items.
    ''' </summary>
    Private Sub art23_13B_ErrorOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art23_13B.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Messages become message items.
    ''' </summary>
    Private Sub art23_13B_MessageOccurred(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art23_13B.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Warnings become warning items.
    ''' </summary>
    Private Sub art23_13B_WarningOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art23_13B.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub
#End Region

#Region "Article11_28.1"
    ''' <summary>
    ''' Article 11.28.1 result. The victim beam and notice, and the interfering beam and group,
    ''' arrive as separate fields on the event rather than through Parent chains.
    ''' </summary>
    Private Sub art11_28_1_No11_28_1(ByVal sender As Object, ByVal e As Coordination.Article11_28_1.ResultEventArgs) Handles art11_28_1.No11_28_1
        If curItemTag Is Nothing Then Exit Sub

        ' Provision No11_28_1 is fixed. This handler is identical to the 9.52.1 handler apart from the
        ' provision number, so change both together.
        Dim coordType As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.No11_28_1)
        Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, False, True)

        ' The summary uses e.freq as given, with the direction taken from the victim beam.
        AddToSummaryData(coordType, "", e.freq, e.vBeam.EmissionDirection, True, flags)

        ' Only the sixth notice flag is set.
        Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, False, False, False, False, True)

        If e.vNotice.NoticeID.HasValue Then
            AddToNoticeLevelData(coordType, e.vNotice.NoticeID.Value, nlflags)
        End If

        ' Only the fifth group flag is set, as in the 9.52.1 handler.
        Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, False, False, False, True)
        ' The mean is taken over the frequencies returned by ToFrequencies(True) on the
        ' interfering group; a mean of 10950 MHz floors to band 10.
        Dim curFreq As Integer = Math.Floor(e.iGroup.ToFrequencies(True).Average(Frequency.enumType.MHz) / 1000) 'can be error if both Down and Up Frequencies are different

        If e.iGroup.GroupID.HasValue Then
            ' The group row uses the interfering beam's name and direction rather than a group
            ' parent's.
            AddToGroupLevelData(coordType, e.iBeam.Name, e.iBeam.EmissionDirection, e.iGroup.GroupID.Value, curFreq, glflags)
        End If
    End Sub

    ''' <summary>
    ''' Errors from the Article 11.28.1 engine become error items.
    ''' </summary>
    Private Sub art11_28_1_ErrorOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art11_28_1.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Messages become message items.
    ''' </summary>
    Private Sub art11_28_1_MessageOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art11_28_1.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Warnings become warning items.
    ''' </summary>
    Private Sub art11_28_1_WarningOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art11_28_1.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub
#End Region

#Region "Article9.52.1"
    ''' <summary>
    ''' Article 9.52.1 result, with the same event fields as the 11.28.1 handler.
    ''' </summary>
    Private Sub art9_52_1_No9_52_1(ByVal sender As Object, ByVal e As Coordination.Article9_52_1.ResultEventArgs) Handles art9_52_1.No9_52_1
        If curItemTag Is Nothing Then Exit Sub

        ' Provision No9_52_1 is fixed. Apart from this provision, the steps match the 11.28.1 handler.
        Dim coordType As New Space_Coordination_Provision(Space_Coordination_Provision.enumSpace_Coordination_Provision.No9_52_1)
        Dim flags As IFIC_Processing.SummaryData.Item.flagsCode = SetupSummaryFlag(False, False, True)

        ' Summary from e.freq, with the direction taken from the victim beam.
        AddToSummaryData(coordType, "", e.freq, e.vBeam.EmissionDirection, True, flags)

        ' Only the sixth notice flag is set.
        Dim nlflags As IFIC_Processing.NoticeLevelData.Item.flagsCode = SetupNoticeFlag(False, False, False, False, False, True)

        If e.vNotice.NoticeID.HasValue Then
            AddToNoticeLevelData(coordType, e.vNotice.NoticeID.Value, nlflags)
        End If

        Dim glflags As IFIC_Processing.GroupLevelData.Item.flagsCode = SetupGroupFlag(False, False, False, False, True)
        ' The interfering group's mean frequency, floored to whole GHz.
        Dim curFreq As Integer = Math.Floor(e.iGroup.ToFrequencies(True).Average(Frequency.enumType.MHz) / 1000) 'can be error if both Down and Up Frequencies are different

        If e.iGroup.GroupID.HasValue Then
            ' Keyed by the interfering beam's name and direction plus the group ID, and skipped
            ' when the ID is missing.
            AddToGroupLevelData(coordType, e.iBeam.Name, e.iBeam.EmissionDirection, e.iGroup.GroupID.Value, curFreq, glflags)
        End If
    End Sub

    ''' <summary>
    ''' Errors from the Article 9.52.1 engine become error items.
    ''' </summary>
    Private Sub art9_52_1_ErrorOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art9_52_1.ErrorOccurred
        messages.AddItem(ctrlMessageList.ItemType.typError, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Messages become message items.
    ''' </summary>
    Private Sub art9_52_1_MessageOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art9_52_1.MessageOccurred
        messages.AddItem(ctrlMessageList.ItemType.typMessage, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub

    ''' <summary>
    ''' Warnings become warning items.
    ''' </summary>
    Private Sub art9_52_1_WarningOccured(ByVal sender As System.Object, ByVal e As ZendaDor.Coordination.InterfaceDataEventArgs) Handles art9_52_1.WarningOccurred
        messages.AddItem(ctrlMessageList.ItemType.typWarning, e.strMessage, , e.Data.ToStringWithChildren())
    End Sub
#End Region
End Class
