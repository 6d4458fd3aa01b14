'***************************************************************************************************************************
'Filters is a class that contains a collection of Filter objects.
'To use this object:
'Create a new instance of Filters
'Add Filters objects by calling .Add
'To apply filters to a notice, call .Apply(Notice)
'REMEMBER:
'Any changes made to the notice object in the filter will be reflected outside the filter.
'If you want to create copies based on filters, remember to call .Clone on the notice object
'BEFORE applying the filter
'***************************************************************************************************************************
<Serializable()> _
Public Class Filters
    Inherits List(Of Filter)

    'Takes in a list of victims and a list of interferers and applies this filters to each of them.
    'Any changes made to the notices will be reflected outside the function.
    Public Sub Apply(ByRef vNotices As List(Of Coordination.Data.cNoticeData), ByRef iNotices As List(Of Coordination.Data.cNoticeData))
        ' Filters run in list order, and each one works on what the earlier ones left.
        For Each vNotice As Coordination.Data.cNoticeData In vNotices
            For Each objFilter In Me
                ' Once a filter sets vNotice to Nothing, the later filters in this inner loop skip
                ' it instead of filtering a missing notice.
                If objFilter.blnEnabled = True AndAlso vNotice IsNot Nothing Then
                    objFilter.ApplyVictim(vNotice)
                End If
            Next
        Next

        For Each iNotice As Coordination.Data.cNoticeData In iNotices
            For Each objFilter In Me
                If objFilter.blnEnabled = True AndAlso iNotice IsNot Nothing Then
                    objFilter.ApplyInterferer(iNotice)
                End If
            Next
        Next
    End Sub

    'Takes in a victim and an interferer and applies this filters to each of them.
    'Any changes made to the notices will be reflected outside the function.
    Public Sub Apply(ByRef vNotice As Coordination.Data.cNoticeData, ByRef iNotice As Coordination.Data.cNoticeData)
        ' A filter whose data source is Victim or Interferer only acts on one of the two notices.
        For Each objFilter In Me
            If objFilter.blnEnabled Then
                If vNotice IsNot Nothing Then objFilter.ApplyVictim(vNotice)
                If iNotice IsNot Nothing Then objFilter.ApplyInterferer(iNotice)
            End If
        Next
    End Sub

    Public Function Clone() As Filters
        Dim res As New Filters
        For Each objFilter In Me
            res.Add(objFilter.Clone)
        Next
        Return res
    End Function
End Class

'***************************************************************************************************************************
'Filter is a class containing a filter definition.
'It has basics like string, blnEnabled and a emumDataSource that are pretty straightforward.
'It has also got a Scope that define more precisely what a satellite or filing will be matched against.
'***************************************************************************************************************************
<Serializable()> _
Public Class Filter
    Public Name As String = "New Filter"
    Public blnEnabled As Boolean = True
    Public objDataSource As enumDataSource
    Public objScope As Scope.ScopeList

    ''' <summary>
    ''' blnEnabled is checked here too, so a direct call skips a disabled filter just as
    ''' Filters.Apply does.
    ''' </summary>
    Public Sub ApplyVictim(ByRef Notice As Coordination.Data.cNoticeData)
        If blnEnabled Then
            If objDataSource = enumDataSource.Victim OrElse objDataSource = enumDataSource.Both Then
                PerformFilter(Notice)
            End If
        End If
    End Sub

    Public Sub ApplyInterferer(ByRef Notice As Coordination.Data.cNoticeData)
        If blnEnabled Then
            If objDataSource = enumDataSource.Interferer OrElse objDataSource = enumDataSource.Both Then
                PerformFilter(Notice)
            End If
        End If
    End Sub

    Public Function Clone() As Filter
        Dim res As New Filter
        With res
            .Name = Name
            .blnEnabled = blnEnabled
            .objDataSource = objDataSource
            ' A filter with no scope keeps Nothing in the copy.
            If objScope IsNot Nothing Then
                .objScope = objScope.Clone
            End If
        End With
        Return res
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Public Function ToListItem(lv As ListView) As ListViewItem
        Dim lstSubItems As New List(Of ctrlListViewExtended.SubItem)
        lstSubItems.Add(New ctrlListViewExtended.SubItem(ToString(), ToString()))

        Select Case objDataSource
            Case enumDataSource.Both
                lstSubItems.Add(New ctrlListViewExtended.SubItem("Victim and Interferer", "Victim and Interferer"))
            Case enumDataSource.Interferer
                lstSubItems.Add(New ctrlListViewExtended.SubItem("Interferer Only", "Interferer Only"))
            Case enumDataSource.Victim
                lstSubItems.Add(New ctrlListViewExtended.SubItem("Victim Only", "Victim Only"))
        End Select

        Dim strScope As String = "(all)"
        If objScope IsNot Nothing Then
            strScope = objScope.ToString
        End If
        lstSubItems.Add(New ctrlListViewExtended.SubItem(strScope, strScope))

        ' Tag links the row back to this filter, and the check box mirrors blnEnabled.
        Dim lvi As ListViewItem = (New ctrlListViewExtended.Item("", lstSubItems)).ToItem(lv.Font)
        lvi.Tag = Me
        lvi.Checked = blnEnabled
        Return lvi
    End Function

    Public Sub UpdateListItem(ByVal obj As ListViewItem)
        Select Case objDataSource
            Case enumDataSource.Both
                ' Sub-item 1 is the data source column and 2 is the scope column, as built in
                ' ToListItem. The item must sit in a ListView, because its font is read from
                ' there.
                obj.SubItems(1) = (New ctrlListViewExtended.SubItem("Victim and Interferer", "Victim and Interferer")).ToSubItem(obj, obj.ListView.Font)
            Case enumDataSource.Interferer
                obj.SubItems(1) = (New ctrlListViewExtended.SubItem("Interferer Only", "Interferer Only")).ToSubItem(obj, obj.ListView.Font)
            Case enumDataSource.Victim
                obj.SubItems(1) = (New ctrlListViewExtended.SubItem("Victim Only", "Victim Only")).ToSubItem(obj, obj.ListView.Font)
        End Select

        Dim strScope As String = "(none)"
        If objScope IsNot Nothing Then
            strScope = objScope.ToString
        End If
        obj.SubItems(2) = (New ctrlListViewExtended.SubItem(strScope, strScope)).ToSubItem(obj, obj.ListView.Font)

        obj.Tag = Me
    End Sub

    'This function applies the filter to the objNotice.
    'Any changes made to the objNotice are reflected outside the function.
    Private Sub PerformFilter(ByRef objNotice As Coordination.Data.cNoticeData)
        ' A filter whose scope was never set counts as the empty list, "(all)" as its list row shows.
        Dim objScope As Scope.ScopeList = If(Me.objScope, New Scope.ScopeList)
        ' An out-of-scope notice loses all its beams and skips the per-beam work.
        If objScope.Applies(objNotice) = Scope.enumScopeApplies.No Then
            objNotice.Beams.Clear()
            Exit Sub
        End If

        Dim iBeam As Integer
        ' Walking backwards lets an item be removed without skipping the one after it.
        For iBeam = objNotice.Beams.Count - 1 To 0 Step -1    'Reverse loop in case we want to remove an element.
            Dim objBeam As Coordination.Data.cBeamData = objNotice.Beams(iBeam)
            ' Filter beam
            If objScope.Applies(objBeam) = Scope.enumScopeApplies.No Then
                objNotice.Beams.Remove(objBeam)
                Continue For
            End If

            Dim lstSplittedGroups As New List(Of Coordination.Data.cGroupData)
            Dim iGroup As Integer
            For iGroup = objBeam.Groups.Count - 1 To 0 Step -1 'Reverse loop in case we want to remove an element.
                Dim objGroup As Coordination.Data.cGroupData = objBeam.Groups(iGroup)
                Dim objSplittedGroup As Coordination.Data.cGroupData = Nothing
                ' Both sets are taken from the group's frequencies before any of the reassignments
                ' below, so changing objGroup.Freq later does not change them.
                Dim objFreqScope As Frequencies = OverlappingTransponders(objGroup.Freq, objScope.ToFrequencies)
                Dim objFreqOutofScope As Frequencies = OverlappingTransponders(objGroup.Freq, Frequencies.FullRange.Except(objScope.ToFrequencies))
                Dim blnRemoveGroup As Boolean = False

                'filter group
                If objScope.Applies(objGroup) = Scope.enumScopeApplies.No Then
                    'the group does not meet the requirements of the filter, out it goes
                    blnRemoveGroup = True
                ElseIf objFreqScope.IsEmpty Then
                    'the group does not meet the requirements of the filter, out it goes
                    blnRemoveGroup = True
                Else
                    ' The group is narrowed to the transponders that overlap the filter's
                    ' frequencies.
                    objGroup.Freq = objFreqScope
                End If

                Dim iEm As Integer
                If blnRemoveGroup = False Then
                    'filter subgroups
                    For iEm = objGroup.Emissions.Count - 1 To 0 Step -1
                        Dim objEmission As Coordination.Data.cEmissionData = objGroup.Emissions(iEm)
                        If objScope.Applies(objEmission) = Scope.enumScopeApplies.No Then
                            'the object does not meet the requirements of the filter, out it goes
                            objGroup.Emissions.Remove(objEmission)
                            If objSplittedGroup IsNot Nothing Then objSplittedGroup.Emissions.RemoveAt(iEm)
                        ElseIf objFreqScope.IsEmpty Then
                            'the object does not meet the requirements of the filter, out it goes
                            objGroup.Emissions.Remove(objEmission)
                        ElseIf objFreqOutofScope.IsEmpty Then
                            ' No frequencies lie outside scope, so no split is needed and the item
                            ' stays.
                            objGroup.Freq = objFreqScope
                        Else
                            ' Only one split copy is made per group. It is cloned here with the
                            ' in-scope frequencies, and the original loses the matched item. The
                            ' original takes the out-of-scope range after its earth stations are
                            ' checked, so the items still to be checked are judged on the in-scope
                            ' range.
                            If objSplittedGroup Is Nothing Then
                                objSplittedGroup = objGroup.Clone
                                objSplittedGroup.Freq = objFreqScope
                            End If
                            objGroup.Emissions.Remove(objEmission)
                        End If
                    Next

                    ' A group with no emissions left is dropped, and its earth stations are then
                    ' checked only for its split copy.
                    If objGroup.Emissions.Count = 0 Then
                        'the group does not meet the requirements of the filter, out it goes
                        blnRemoveGroup = True
                    End If
                End If

                Dim iES As Integer
                If blnRemoveGroup = False OrElse objSplittedGroup IsNot Nothing Then
                    'filter subgroups
                    For iES = objGroup.AssociatedEarthStations.Count - 1 To 0 Step -1
                        Dim objES As Coordination.Data.cAssociatedEarthStationData = objGroup.AssociatedEarthStations(iES)
                        If objScope.Applies(objES) = Scope.enumScopeApplies.No Then
                            'the object does not meet the requirements of the filter, out it goes
                            objGroup.AssociatedEarthStations.Remove(objES)
                            If objSplittedGroup IsNot Nothing Then objSplittedGroup.AssociatedEarthStations.RemoveAt(iES)
                        ElseIf objFreqScope.IsEmpty Then
                            'the object does not meet the requirements of the filter, out it goes
                            objGroup.AssociatedEarthStations.Remove(objES)
                        ElseIf objFreqOutofScope.IsEmpty Then
                            objGroup.Freq = objFreqScope
                        Else
                            ' If the emissions loop already made the split copy, it is reused
                            ' here, so emissions and earth stations share one split group.
                            If objSplittedGroup Is Nothing Then
                                objSplittedGroup = objGroup.Clone
                                objSplittedGroup.Freq = objFreqScope
                            End If
                            objGroup.AssociatedEarthStations.Remove(objES)
                        End If
                    Next
                    If objSplittedGroup IsNot Nothing Then objGroup.Freq = objFreqOutofScope

                    If objGroup.AssociatedEarthStations.Count = 0 Then
                        'the group does not meet the requirements of the filter, out it goes
                        blnRemoveGroup = True
                    End If
                End If

                If blnRemoveGroup Then
                    objBeam.Groups.Remove(objGroup)
                End If
                ' The split copy is kept even when the original group is removed above.
                If Not objSplittedGroup Is Nothing Then lstSplittedGroups.Add(objSplittedGroup)
            Next

            ' Split groups are added only after the group loop, so the reverse index loop never
            ' visits them or has its indices shifted.
            If lstSplittedGroups.Count > 0 Then
                For Each sgro As Coordination.Data.cGroupData In lstSplittedGroups
                    objBeam.AddGroup(sgro)
                Next
            End If

            ' A beam is dropped once every group in it is gone.
            If objBeam.Groups.Count = 0 Then
                'the object does not meet the requirements of the filter, out it goes
                objNotice.Beams.Remove(objBeam)
            End If
        Next

        ' A notice with no beams left is reported to the caller as Nothing.
        If objNotice.Beams.Count = 0 Then
            ' ByRef hands Nothing back to the caller when every beam was dropped. A notice
            ' rejected at the top keeps its object with an empty Beams list instead.
            objNotice = Nothing ' return nothing
        End If
    End Sub

    ' return the transponders in objSource which are included in objScope
    Private Function OverlappingTransponders(objSource As Frequencies, objScope As Frequencies) As Frequencies
        Dim res As New Frequencies

        'Find groups with a transponder within the band
        If Not objSource.IsEmpty Then
            ' An empty source gives an empty result, never Nothing.
            For Each objFreq As Frequency In objSource.Data
                If objScope.IsOverlap(objFreq) Then
                    res.Data.Add(objFreq.Clone)
                End If
            Next
        End If

        Return res
    End Function
End Class
