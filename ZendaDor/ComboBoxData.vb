''' <summary>
''' A serializable snapshot of a ComboBox (the one a TreeNodeCombo carries): its style, the items
''' that can be serialized, the selection and the text. ToComboBox builds a new ComboBox from it.
''' </summary>
<Serializable()> Public Class ComboBoxData
    Public Items As New List(Of Object)
    Public SelectedIndex As Integer = -1
    Public Text As String = ""
    Public DropDownStyle As ComboBoxStyle = ComboBoxStyle.DropDown
    Public Width As Integer = 121

    Public Sub New()
    End Sub

    Public Sub New(ByVal cmb As ComboBox)
        For Each obj As Object In cmb.Items
            If obj IsNot Nothing AndAlso obj.GetType.IsSerializable Then Items.Add(obj)
        Next
        ' The index is kept only while every item was kept, so it still points at the same item.
        If Items.Count = cmb.Items.Count Then SelectedIndex = cmb.SelectedIndex
        Text = cmb.Text
        DropDownStyle = cmb.DropDownStyle
        Width = cmb.Width
    End Sub

    Public Function ToComboBox() As ComboBox
        Dim cmb As New ComboBox With {.DropDownStyle = DropDownStyle, .Width = Width}
        cmb.Items.AddRange(Items.ToArray)
        If SelectedIndex >= 0 AndAlso SelectedIndex < cmb.Items.Count Then
            cmb.SelectedIndex = SelectedIndex
        ElseIf DropDownStyle <> ComboBoxStyle.DropDownList Then
            cmb.Text = Text
        End If
        Return cmb
    End Function
End Class
