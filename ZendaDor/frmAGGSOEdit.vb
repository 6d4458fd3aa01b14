''' <summary>
''' Edits a custom AG/GSO space-station gain curve as text lines of gain and longitude, checks it
''' against the obscured-zone longitudes and plots it. Initialize works on the object returned by
''' Clone, fills the label and name box, then runs ValidateData, DisplayData and UpdatePlot in that
''' order while blnInitializing keeps the TextChanged handlers idle. Afterwards, name edits only
''' rename and replot, while data edits reparse the points into Data, revalidate and replot. The
''' error text set on txtData is the shared state: it enables the OK button and decides whether the
''' plot shows a diagram. Toolbar buttons load or save the data by serialization, or reformat the
''' text.
''' </summary>
Public Class frmAGGSOEdit
    Public Data As AGGSO_SpaceStation.Custom
    Private blnInitializing As Boolean = True
    ''' <summary>
    ''' Keeps the label text with its &lt;obX&gt; and &lt;obY&gt; placeholders, captured on the
    ''' first Initialize, so later calls can fill them again for a new orbital position.
    ''' </summary>
    Private strDataLabelTemplate As String

    Public Sub Initialize(ByVal _data As AGGSO_SpaceStation.Custom)
        Me.blnInitializing = True

        Dim ptfObscured As PointF = ITUAPI.GIMS.GSO_Data.ObscuredZone(_data.OrbitalPosition)
        If Me.strDataLabelTemplate Is Nothing Then Me.strDataLabelTemplate = Me.lblData.Text
        Me.lblData.Text = Replace(Replace(Me.strDataLabelTemplate, "<obX>", ptfObscured.X.ToString), "<obY>", ptfObscured.Y.ToString)
        Me.txtName.Text = _data.Name

        Me.Data = _data.Clone

        ' ValidateData must run before UpdatePlot, because UpdatePlot reads the error it sets to
        ' decide whether to draw.
        Me.ValidateData()
        Me.DisplayData()
        Me.UpdatePlot()

        Me.blnInitializing = False
    End Sub

    ''' <summary>
    ''' Builds a Custom from a GSO_Data that has only sat_pos set, then takes the same path as the
    ''' other overload.
    ''' </summary>
    Public Sub Initialize(ByVal strName As String, ByVal orbitalLocation As Single)
        Dim gsoData As New ITUAPI.GIMS.GSO_Data
        gsoData.sat_pos = orbitalLocation
        Dim customData As New AGGSO_SpaceStation.Custom(gsoData, True)
        customData.Name = strName
        Me.Initialize(customData)
    End Sub

    Private Sub ValidateData()
        Dim ptObscured As PointF = ITUAPI.GIMS.GSO_Data.ObscuredZone(Me.Data.OrbitalPosition)

        ' Clears the previous message first; otherwise a stale error would keep OK disabled after
        ' the data is corrected.
        Me.err.SetError(Me.txtData, "")
        If Me.Data.Data Is Nothing Then
            Me.err.SetError(Me.txtData, "No data specified")
        ElseIf Me.Data.Data.points Is Nothing OrElse Me.Data.Data.points.Count = 0 Then
            Me.err.SetError(Me.txtData, "No points specified. You must at least specify a value for 0, " & ptObscured.X & " and " & ptObscured.Y)
        Else
            Dim lstPoints As List(Of ITUAPI.GIMS.Elements.GSO_Point) = Me.Data.Data.points.ToList
            ' Tests for a point at each obscured-zone longitude, building the probe points with
            ' gain 0; X is checked before Y, so only the first missing one is reported.
            If Not lstPoints.Contains(New ITUAPI.GIMS.Elements.GSO_Point(ptObscured.X, 0)) Then
                Me.err.SetError(Me.txtData, "No gain specified for the obscured zone longitude: " & ptObscured.X)
            ElseIf Not lstPoints.Contains(New ITUAPI.GIMS.Elements.GSO_Point(ptObscured.Y, 0)) Then
                Me.err.SetError(Me.txtData, "No gain specified for the obscured zone longitude: " & ptObscured.Y)
            Else
                ' Only reached when both obscured-zone longitudes have points.
                Me.Data.Data.PopulateDataWithResults(Me.Data.OrbitalPosition, lstPoints)
            End If
        End If

        Me.btnOK.Enabled = Not Me.IsError
    End Sub

    Private Function IsError() As Boolean
        If Me.err.GetError(Me.txtData) <> "" Then Return True
        Return False
    End Function

    Private Sub DisplayData()
        Me.txtData.Text = ""
        If (Not Me.Data.Data Is Nothing AndAlso Not Me.Data.Data.points Is Nothing) Then
            Me.txtData.Text = Me.GSOPointsToString(Me.Data.Data.points.ToList)
        End If
    End Sub

    Private Function GSOPointsToString(ByVal lstPoints As List(Of ITUAPI.GIMS.Elements.GSO_Point)) As String
        Dim lst As New List(Of String)
        For Each pt As ITUAPI.GIMS.Elements.GSO_Point In lstPoints
            ' One line per point with the current culture's list separator, the same separator
            ' FromTextLine splits on; with a "," separator, gain 3 and longitude 12.5 give
            ' "3.00,12.5000".
            lst.Add(Format(pt.gain, "0.00") & System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator & Format(pt.lng, "0.0000"))
        Next
        If lst.Count > 0 Then
            Return Join(lst.ToArray, vbCrLf)
        End If
        Return ""
    End Function

    Private Sub UpdatePlot()
        Dim diagram As New ctrlAGGSOViewer.Diagram(Me.Data.Name, Color.Black, Me.Data)
        Me.aggsoPlot.SetTitle(Me.Data.Name)

        ' Clearing first means data with an error shows an empty plot that keeps the title.
        Me.aggsoPlot.Data.Clear()
        If Not Me.IsError() Then
            Me.aggsoPlot.Data.Add(diagram)
        End If
        Me.aggsoPlot.RefreshPlot()
    End Sub

    Private Function RetrieveDataFromText(ByVal strText As String) As List(Of ITUAPI.GIMS.Elements.GSO_Point)
        ' Splits on vbLf only, so lines from vbCrLf text keep a trailing carriage return, which
        ' Single.TryParse accepts as trailing white space.
        Dim lstLines As List(Of String) = Split(strText.ToArray, vbLf).ToList

        'now put the gain and longitude to the table
        Dim lstPoints As New List(Of ITUAPI.GIMS.Elements.GSO_Point)
        For Each strLine As String In lstLines
            Dim pt As New ITUAPI.GIMS.Elements.GSO_Point(0, 0)
            ' Lines that fail to parse are dropped without any message.
            If Me.FromTextLine(strLine, pt) Then
                lstPoints.Add(pt)
            End If
        Next

        ' Orders the points by GSO_Point's own comparison.
        lstPoints.Sort()
        Return lstPoints
    End Function

    Private Function FromTextLine(ByVal str As String, ByRef obj As ITUAPI.GIMS.Elements.GSO_Point) As Boolean
        Dim lst As List(Of String) = Split(str, System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator).ToList
        ' Exactly two fields are required, so "5" or "1,2,3" is rejected with a "," separator.
        If lst.Count = 2 Then
            Dim flt1, flt2 As Single
            If Single.TryParse(lst.Item(0), flt1) Then
                ' gain may already be set when the longitude then fails to parse; the caller
                ' discards the point whenever False is returned.
                obj.gain = flt1
            Else
                Return False
            End If
            If Single.TryParse(lst.Item(1), flt2) Then
                obj.lng = flt2
            Else
                Return False
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rewriting the text drops unparsable lines and sorts the points; setting txtData.Text raises
    ''' TextChanged, which reparses and revalidates.
    ''' </summary>
    Public Sub FixPoints()
        Dim lstPoints As List(Of ITUAPI.GIMS.Elements.GSO_Point) = Me.RetrieveDataFromText(Me.txtData.Text)
        Me.txtData.Text = Me.GSOPointsToString(lstPoints)
    End Sub


    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If Me.blnInitializing Then Exit Sub
        Me.Data.Name = Me.txtName.Text
        Me.UpdatePlot()
    End Sub


    Private Sub txtData_TextChanged(sender As Object, e As EventArgs) Handles txtData.TextChanged
        If Me.blnInitializing Then Exit Sub

        Dim lstPoints As List(Of ITUAPI.GIMS.Elements.GSO_Point) = Me.RetrieveDataFromText(Me.txtData.Text)
        ' Replaces the whole point array, even with an empty list.
        Me.Data.Data.points = lstPoints.ToArray

        Me.ValidateData()
        Me.UpdatePlot()

    End Sub

    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolOpen.Click, toolSave.Click, toolValidate.Click
        ' Chooses the action by comparing the sender's Name with each button's Name.
        Select Case CType(sender, ToolStripButton).Name
            Case Me.toolOpen.Name
                Dim strFilename As String = ""
                If OpenFileDialog(strFilename, Nothing, "Load Custom AG/GSO Data", "Custom AG/GSO Data File (*.sc2aggso)|*.sc2aggso") Then
                    Try
                        Dim obj As Object = LoadFromSerialization(strFilename, Nothing)
                        If TypeOf obj Is AGGSO_SpaceStation.Custom Then
                            ' Reinitializes the whole form from the loaded object, so the label,
                            ' text and plot follow its orbital position.
                            Me.Initialize(obj)
                        Else
                            MessageBox(Me.ParentForm, "frmAGGSOEdit.tool_click.toolOpen.IncorrectFileFormat", "Incorrect File Format", frmMessage.enumMessage.typExclamation, "The file specified did not contain custom AG/GSO data.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                        End If
                    Catch ex As Exception
                        MessageBox(Me.ParentForm, "frmAGGSOEdit.tool_click.toolOpen.Error", "Error Occurred", frmMessage.enumMessage.typError, "The following error occurred attempting to read from the file specified: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    End Try
                End If

            Case Me.toolSave.Name
                Dim strFilename As String = ""
                If SaveFileDialog(strFilename, Nothing, "Save Custom AG/GSO Data", "Custom AG/GSO Data File (*.sc2aggso)|*.sc2aggso") Then
                    Try
                        ' Saves Data as it stands, whether or not validation has reported an
                        ' error.
                        SaveToSerialization(strFilename, Me.Data)
                    Catch ex As Exception
                        MessageBox(Me.ParentForm, "frmAGGSOEdit.tool_click.toolSave.Error", "Error Occurred", frmMessage.enumMessage.typError, "The following error occurred attempting to save the custom AG/GSO data: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    End Try
                End If

            Case Me.toolValidate.Name
                Me.FixPoints()


        End Select
    End Sub

#Region "Standard Form Controls"
    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Form settings are stored and restored under the form's Name.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub
#End Region

End Class
