''' <summary>
''' A serializable snapshot of a ListView: its columns, groups and items with their subitems and
''' the tags that can be serialized. PopulateListView rebuilds them in another (or the same) list.
''' </summary>
<Serializable()> Public Class ListViewData
    Public Columns As New List(Of ColumnData)
    ''' <summary>
    ''' Each pair is a group's name and header. Items refer to a group by its index in this list.
    ''' </summary>
    Public Groups As New List(Of KeyValuePair(Of String, String))
    Public Items As New List(Of ItemData)

    <Serializable()> Public Class ColumnData
        Public Text As String
        Public Name As String
        Public Width As Integer
        Public TextAlign As HorizontalAlignment
        Public Tag As Object
    End Class

    <Serializable()> Public Class SubItemData
        Public Text As String
        Public Tag As Object
        Public ForeColor As Color
        Public BackColor As Color
        Public Font As Font
    End Class

    <Serializable()> Public Class ItemData
        Public ImageKey As String
        Public Checked As Boolean
        Public Selected As Boolean
        Public UseItemStyleForSubItems As Boolean
        ''' <summary>
        ''' -1 means the item has no group.
        ''' </summary>
        Public Group As Integer = -1
        Public Tag As Object
        Public SubItems As New List(Of SubItemData)
    End Class

    Public Sub New()
    End Sub

    Public Sub New(ByVal lv As ListView)
        For Each col As ColumnHeader In lv.Columns
            ' Tags whose type is not serializable are stored as Nothing, so the whole snapshot can
            ' still be serialized.
            Columns.Add(New ColumnData With {.Text = col.Text, .Name = col.Name, .Width = col.Width, .TextAlign = col.TextAlign, .Tag = Serializable(col.Tag)})
        Next
        For Each grp As ListViewGroup In lv.Groups
            Groups.Add(New KeyValuePair(Of String, String)(grp.Name, grp.Header))
        Next
        For Each itm As ListViewItem In lv.Items
            Dim d As New ItemData With {.ImageKey = itm.ImageKey, .Checked = itm.Checked, .Selected = itm.Selected, .UseItemStyleForSubItems = itm.UseItemStyleForSubItems, .Tag = Serializable(itm.Tag)}
            ' IndexOf gives the same index as Groups because both walk lv.Groups in order.
            If itm.Group IsNot Nothing Then d.Group = lv.Groups.IndexOf(itm.Group)
            For Each s As ListViewItem.ListViewSubItem In itm.SubItems
                d.SubItems.Add(New SubItemData With {.Text = s.Text, .Tag = Serializable(s.Tag), .ForeColor = s.ForeColor, .BackColor = s.BackColor, .Font = s.Font})
            Next
            Items.Add(d)
        Next
    End Sub

    Private Shared Function Serializable(ByVal obj As Object) As Object
        ' Only the tag's own type is checked, not the objects it refers to.
        If obj IsNot Nothing AndAlso obj.GetType.IsSerializable Then Return obj
        Return Nothing
    End Function

    ''' <summary>Replaces the list's columns, groups and items with the saved ones.</summary>
    Public Sub PopulateListView(ByVal lv As ListView)
        ' BeginUpdate suspends redrawing until EndUpdate, while the whole list is rebuilt.
        lv.BeginUpdate()
        lv.Items.Clear()
        lv.Groups.Clear()
        lv.Columns.Clear()
        For Each c In Columns
            Dim col As ColumnHeader = lv.Columns.Add(c.Name, c.Text, c.Width, c.TextAlign, "")
            col.Tag = c.Tag
        Next
        For Each g In Groups
            lv.Groups.Add(g.Key, g.Value)
        Next
        For Each d In Items
            Dim itm As New ListViewItem With {.ImageKey = d.ImageKey, .Checked = d.Checked, .UseItemStyleForSubItems = d.UseItemStyleForSubItems, .Tag = d.Tag}
            For i As Integer = 0 To d.SubItems.Count - 1
                Dim s = d.SubItems(i)
                Dim sub1 As New ListViewItem.ListViewSubItem(itm, s.Text, s.ForeColor, s.BackColor, s.Font) With {.Tag = s.Tag}
                ' A new item already holds its first subitem, which is replaced.
                If i = 0 Then itm.SubItems(0) = sub1 Else itm.SubItems.Add(sub1)
            Next
            ' A group index that is out of range, such as -1, leaves the item without a group.
            If d.Group >= 0 AndAlso d.Group < lv.Groups.Count Then itm.Group = lv.Groups(d.Group)
            lv.Items.Add(itm)
            itm.Selected = d.Selected
        Next
        lv.EndUpdate()
    End Sub
End Class
