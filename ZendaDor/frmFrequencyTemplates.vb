''' <summary>
''' Dialog that lists the frequency templates of the reports, like frmAdminTemplates. Each
''' template is edited as text in frmFrequencyTemplate: an optional name line, then one
''' "direction,start MHz,stop MHz" line per band, E for emission (downlink) and R for reception
''' (uplink), separated by the culture's list separator.
''' </summary>
Public Class frmFrequencyTemplates
    Inherits frmTemplatesBase(Of Reports.FrequencyTemplate)

    ''' <summary>
    ''' Reuses the base dialog's controls, retitling the group box and the second column so that it
    ''' lists frequencies.
    ''' </summary>
    Public Sub New()
        Name = "frmFrequencyTemplates"
        Text = "Frequency Templates"
        groupTemplate.Text = "Frequency Templates"
        colPath.Text = "Frequencies"
    End Sub

    Public Sub Initialize(objTemplates As List(Of Reports.FrequencyTemplate), selectedTemplateKey As String)
        Me.Icon = My.Resources.report_icon
        ' The list holds what Clone returns, not the objects passed in. Any template whose Key
        ' equals selectedTemplateKey is selected, and UpdateButtons then runs so the buttons match
        ' that selection.
        For Each template As Reports.FrequencyTemplate In objTemplates
            Dim lvItem As ListViewItem = lv.Items.Add(New ListViewItem({"", ""}))
            UpdateItem(lvItem, template.Clone)
            If template.Key = selectedTemplateKey Then lvItem.Selected = True
        Next
        UpdateButtons()
    End Sub

    Private Sub UpdateItem(lvItem As ListViewItem, obj As Reports.FrequencyTemplate)
        lvItem.Text = obj.Name
        ' Each band is shown as its direction name, a space and its frequency text, and bands are
        ' joined by ", ", as in "Downlink …, Uplink …".
        lvItem.SubItems(1).Text = String.Join(", ", obj.Data.Select(Function(t) t.Item2.ToString & " " & t.Item1.ToString).ToArray)
        ' The Tag holds the template, which the edit and rename handlers read back.
        lvItem.Tag = obj
    End Sub

    ''' <summary>
    ''' The template in the lines; a first line that is no band is its name. Lines that cannot be read
    ''' are counted in intSkipped; empty lines are ignored.
    ''' </summary>
    Public Shared Function TemplateFromText(strLines As List(Of String), ByRef intSkipped As Integer) As Reports.FrequencyTemplate
        Dim template As New Reports.FrequencyTemplate
        ' The current culture sets the separator, and Double.TryParse also uses it, so text
        ' written under one culture may not read back under another.
        Dim strSep As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        intSkipped = 0
        For i As Integer = 0 To strLines.Count - 1
            Dim strLine As String = strLines(i).Trim
            If strLine = "" Then Continue For
            ' StringSplitOptions.None keeps empty parts, so "E,,12" still has three parts and then
            ' fails to parse.
            Dim parts As String() = strLine.Split({strSep}, StringSplitOptions.None)
            Dim dblStart, dblStop As Double
            Dim eDir As FilingData.BeamData.typEmissionDirection = FilingData.BeamData.typEmissionDirection.None
            If parts.Length = 3 Then
                Select Case parts(0).Trim.ToUpper
                    Case "E" : eDir = FilingData.BeamData.typEmissionDirection.Downlink
                    Case "R" : eDir = FilingData.BeamData.typEmissionDirection.Uplink
                End Select
            End If
            ' AndAlso short-circuits, so parts(1) is read only after three parts were found. With
            ' "," as separator, "E,10.7,11.7" passes and becomes 10700000000 to 11700000000 Hz.
            ' Equal bounds or values outside the Long range fail.
            If eDir <> FilingData.BeamData.typEmissionDirection.None AndAlso Double.TryParse(parts(1), dblStart) AndAlso Double.TryParse(parts(2), dblStop) AndAlso dblStart < dblStop AndAlso dblStart * 1000000.0 > Long.MinValue AndAlso dblStop * 1000000.0 < Long.MaxValue Then
                template.Data.Add(New Tuple(Of Frequency, FilingData.BeamData.typEmissionDirection)(New Frequency(CLng(dblStart * 1000000.0), CLng(dblStop * 1000000.0)), eDir))
            ElseIf i = 0 Then
                template.Name = strLine
            Else
                intSkipped += 1
            End If
        Next
        Return template
    End Function

    Public Shared Function TemplateToText(template As Reports.FrequencyTemplate) As List(Of String)
        Dim strLines As New List(Of String)
        ' The name is always the first line. A blank name is ignored when read back, so bands
        ' still parse from the second line.
        If template Is Nothing Then Return strLines
        Dim strSep As String = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        strLines.Add(template.Name)
        For Each item In template.Data
            ' Any direction other than Uplink, None included, is written as E and reads back as
            ' Downlink.
            Dim strDir As String = If(item.Item2 = FilingData.BeamData.typEmissionDirection.Uplink, "R", "E")
            strLines.Add(strDir & strSep & item.Item1.Minimum(Frequency.enumType.MHz).ToString & strSep & item.Item1.Maximum(Frequency.enumType.MHz).ToString)
        Next
        Return strLines
    End Function

    Private Sub toolData_Click(sender As Object, e As EventArgs) Handles toolEdit.Click, toolAdd.Click
        ' Edit needs exactly one selected item. Add ignores the selection and opens an empty
        ' editor.
        Dim lvItem As ListViewItem = If(lv.SelectedItems.Count = 1, lv.SelectedItems(0), Nothing)
        If sender Is toolAdd OrElse (sender Is toolEdit AndAlso lvItem IsNot Nothing) Then
            Using frm As New frmFrequencyTemplate
                frm.Initialize(If(lvItem Is Nothing OrElse sender Is toolAdd, Nothing, CType(lvItem.Tag, Reports.FrequencyTemplate)))
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    If sender Is toolAdd Then
                        lvItem = lv.Items.Add(New ListViewItem({"", ""}))
                        UpdateItem(lvItem, frm.Data)
                        lvItem.Selected = True
                    Else
                        Dim obj As Reports.FrequencyTemplate = frm.Data
                        ' The edited copy keeps the original Key, so the template is replaced
                        ' rather than added.
                        obj.Key = CType(lvItem.Tag, Reports.FrequencyTemplate).Key
                        UpdateItem(lvItem, obj)
                    End If
                End If
            End Using
        End If
    End Sub

    Private Sub lv_AfterLabelEdit(sender As Object, e As LabelEditEventArgs) Handles lv.AfterLabelEdit
        ' e.Label is Nothing when the edit is cancelled, and then the name is left unchanged.
        If e.Label IsNot Nothing AndAlso TypeOf lv.Items(e.Item).Tag Is Reports.FrequencyTemplate Then CType(lv.Items(e.Item).Tag, Reports.FrequencyTemplate).Name = e.Label
    End Sub
End Class
