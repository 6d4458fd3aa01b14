' Edits a list of downlink limits, showing each limit as a checkable row in a grouped ListView.
' Initialize sets up the working list and fills the view. Each row's Tag holds its limit object.
' Checking a row writes the enabled flag back to that object, and the Add, Edit and Remove buttons
' keep the ListView and the CustomData collection of Data in step. Form settings are loaded when
' the form is shown and saved when it closes.
Imports ZendaDor.PFD_Downlink_Limits

Public Class frmPFDDownlinkLimits

#Region "Data Objects"

    Private _Data As LimitList
    Public ReadOnly Property Data() As LimitList
        Get
            Return _Data
        End Get
    End Property

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Must run before the form is shown, because the ListView is filled only here. A Nothing
    ''' argument yields a new list filled with defaults. Otherwise the form works on obj.Clone()
    ''' rather than on obj itself, and callers read the result back through Data.
    ''' </summary>
    Public Sub Initialize(ByVal obj As LimitList)
        If obj Is Nothing Then
            _Data = New LimitList
            _Data.PopulateDefaultList()
        Else
            _Data = obj.Clone()
        End If

        'Perform listview load using manual listview items so we can add ListViewGroupCollection items.
        Dim lvItems As New List(Of ListViewItem)
        ' The custom group is created only when custom limits exist. If there are none,
        ' customGroup stays Nothing until AddCustomLimit creates it.
        If _Data.CustomData IsNot Nothing AndAlso _Data.CustomData.Count > 0 Then
            customGroup = New ListViewGroup("Custom Limits (User Specified)")
            lv.Groups.Add(customGroup)
            For Each limitItem As interfaceLimit In _Data.CustomData
                Dim lvItem As ListViewItem = InterfaceLimitToListViewItem(limitItem)
                lvItem.Group = customGroup
                lvItems.Add(lvItem)
            Next
        End If
        For Each limitList As interfaceLimitList In _Data.Data
            Dim group As ListViewGroup = New ListViewGroup(limitList.Name & " (" & limitList.Description & ")")
            lv.Groups.Add(group)
            ' Only sublists that are also List(Of interfaceLimit) get rows. Any other
            ' implementation leaves its group empty.
            If TypeOf (limitList) Is List(Of interfaceLimit) Then
                For Each limitItem As interfaceLimit In DirectCast(limitList, List(Of interfaceLimit))
                    Dim lvItem As ListViewItem = InterfaceLimitToListViewItem(limitItem)
                    lvItem.Group = group
                    lvItems.Add(lvItem)
                Next
            End If
        Next
        ' All rows go in with a single AddRange after every group has been registered.
        lv.Items.AddRange(lvItems.ToArray())
        UpdateButtons()

    End Sub

#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Shared by Initialize, AddCustomLimit and the Edit branch. Nothing means no custom group has
    ''' been added to the ListView yet.
    ''' </summary>
    Private customGroup As ListViewGroup = Nothing
    Private Sub AddCustomLimit(ByVal objLimit As interfaceLimit)
        If customGroup Is Nothing Then
            customGroup = New ListViewGroup("Custom Limits (User Specified)")
            ' Inserted at index 0 so custom limits sit above the built-in groups, matching the
            ' order Initialize uses.
            lv.Groups.Insert(0, customGroup)
        End If
        Dim lvi As ListViewItem = InterfaceLimitToListViewItem(objLimit)
        lvi.Group = customGroup
        lv.Focus()
        lv.Items.Add(lvi)
        lv.SelectedItems.Clear()
        lvi.Selected = True
        lvi.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Builds a row with name and description columns. The Tag keeps the limit object so later
    ''' events can reach it, and Checked mirrors blnEnabled.
    ''' </summary>
    Private Function InterfaceLimitToListViewItem(ByVal objLimit As interfaceLimit) As ListViewItem
        Dim subitems As New List(Of ctrlListViewExtended.SubItem)
        subitems.Add(New ctrlListViewExtended.SubItem(objLimit.Name, objLimit.Name))
        subitems.Add(New ctrlListViewExtended.SubItem(objLimit.Description, objLimit.Description))
        Dim genericItem As New ctrlListViewExtended.Item("", subitems)
        Dim lvi As ListViewItem = genericItem.ToItem(lv.Font)
        lvi.Tag = objLimit
        lvi.Checked = objLimit.blnEnabled
        Return lvi
    End Function

#End Region

#Region "Form Events"

    Private Sub UpdateButtons()
        toolEdit.Enabled = False
        toolRemove.Enabled = False
        If lv.SelectedItems.Count = 1 AndAlso lv.SelectedItems(0).Tag IsNot Nothing AndAlso TypeOf (lv.SelectedItems(0).Tag) Is interfaceLimit Then
            Dim selectedItemType As Type = DirectCast(lv.SelectedItems(0).Tag, interfaceLimit).GetType()
            ' The types are compared exactly with Is, so a subclass of StandardFixed or
            ' CustomAngleOfArrival leaves Edit and Remove disabled.
            If selectedItemType Is GetType(StandardFixed) OrElse selectedItemType Is GetType(CustomAngleOfArrival) Then
                toolEdit.Enabled = True
                toolRemove.Enabled = True
            End If
        End If
    End Sub

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Load user control settings
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save user control settings
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub

    Private Sub lv_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lv.ItemChecked
        If e.Item IsNot Nothing AndAlso e.Item.Tag IsNot Nothing AndAlso TypeOf (e.Item.Tag) Is interfaceLimit Then
            Dim limit As interfaceLimit = DirectCast(e.Item.Tag, interfaceLimit)
            limit.blnEnabled = e.Item.Checked
        End If
    End Sub

#End Region

#Region "Tool Events"

    Private Sub tool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolAdd.Click, toolEdit.Click, toolRemove.Click
        Dim control As ToolStripButton = DirectCast(sender, ToolStripButton)
        Select Case control.Name
            Case toolAdd.Name
                Using frm As New frmPFDDownlinkLimit()
                    Dim lim As PFD_Downlink_Limits.StandardFixed = New PFD_Downlink_Limits.StandardFixed()
                    frm.InitializeWithoutBuiltIn(lim)
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' The limit returned by the dialog is added to both the view and
                        ' CustomData only when the user confirms with OK.
                        AddCustomLimit(frm.Data)
                        Me.Data.CustomData.Add(frm.Data)
                    End If
                End Using

            Case toolEdit.Name
                Using frm As New frmPFDDownlinkLimit()
                    Dim lim As interfaceLimit = DirectCast(lv.SelectedItems(0).Tag, interfaceLimit)
                    frm.InitializeWithoutBuiltIn(lim)
                    If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Dim lvi As ListViewItem = Me.InterfaceLimitToListViewItem(frm.Data)
                        lvi.Group = customGroup

                        ' The new row is inserted at the selected row's index, which pushes the
                        ' old row down by one. The old row stays selected, so the next line
                        ' removes it, not the new row.
                        lvi = lv.Items.Insert(lv.SelectedItems(0).Index, lvi)

                        lv.SelectedItems(0).Remove()

                        lv.Focus()
                        lv.SelectedItems.Clear()
                        lvi.Selected = True
                        lvi.EnsureVisible()

                        ' The original reference is removed and the edited result appended.
                        ' CustomData therefore moves the edited limit to its end, while the
                        ' ListView keeps it in place.
                        Me.Data.CustomData.Remove(lim)
                        Me.Data.CustomData.Add(frm.Data)
                    End If
                End Using

            Case toolRemove.Name
                If lv.SelectedItems.Count > 0 Then
                    ' The limit is removed by the reference held in the row's Tag, and then the
                    ' selected row itself is removed.
                    Me.Data.CustomData.Remove(DirectCast(lv.SelectedItems(0).Tag, interfaceLimit))
                    lv.Items.Remove(lv.SelectedItems(0))
                End If

        End Select
    End Sub


#End Region

    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        UpdateButtons()
    End Sub
End Class
