''' <summary>
''' Edits an earth-station antenna pattern made of a name and angle–gain points, shown one point per
''' text line. Initialize loads a clone and fills both text boxes. Those assignments fire the
''' TextChanged handlers, which write the text back into Data. Each text edit rebuilds the point
''' list from scratch and raises DataChanged, so a listener reads Data after every change.
''' </summary>
Public Class ctrlAntenna_EarthStation_Custom
    Public Data As New Antenna_EarthStation.Custom
    Public Event DataChanged As EventHandler

    Dim blnInitializing As Boolean = True

    Public Sub Initialize(ByVal _data As Antenna_EarthStation.Custom)
        lblData.Text = "Each line should specify a gain point in the format: 'angle" & _
            Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator & _
            "gain'. There should be a point at angle 0 and 180 degrees."
        Data = DirectCast(_data.Clone(), Antenna_EarthStation.Custom)

        Me.DisplayData()
    End Sub

    Protected Overridable Sub OnDataChanged()
        RaiseEvent DataChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub DisplayData()
        Me.txtName.Text = Data.Name

        Dim strList As New List(Of String)
        For Each obj In Data.Data
            strList.Add(ToRTFLine(obj))
        Next

        ' Setting the text fires txtData_TextChanged, which parses these lines back into Data.Data
        ' and sorts them.
        txtData.Text = Join(strList.ToArray, vbNewLine)
        blnInitializing = False
        Me.OnDataChanged()
    End Sub

    Private Function ToRTFLine(ByVal obj As Antenna_EarthStation.OffAxisGain) As String
        Dim strList As New List(Of String)
        strList.Add(obj.angle.ToString)
        strList.Add(obj.gain.ToString)
        Return Join(strList.ToArray, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
    End Function

    Private Function FromRTFLine(ByVal str As String, ByRef obj As Antenna_EarthStation.OffAxisGain) As Boolean
        ' Splitting and parsing both follow the current culture. With a comma separator, "10,32.5"
        ' gives angle 10 and gain 32.5, but "10,32,5" splits into three pieces and is rejected.
        Dim strList As List(Of String) = Split(str, Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator).ToList
        If strList.Count = 2 Then
            Dim tmp As Single
            If Single.TryParse(strList(0), tmp) Then
                obj.angle = tmp
            Else
                Return False
            End If

            If Single.TryParse(strList(1), tmp) Then
                obj.gain = tmp
            Else
                Return False
            End If

            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ConstructDataFromRTF(ByVal obj As String)
        ' Splitting on line feed alone can leave a trailing carriage return, which
        ' Single.TryParse's default style accepts as white space.
        Dim strList As List(Of String) = Split(New String(obj.ToArray()), vbLf).ToList
        Data.Data.Clear()
        For Each str As String In strList
            Dim p As New Antenna_EarthStation.OffAxisGain(0, 0)
            ' Lines that fail to parse, including blank ones, are skipped without notice.
            If FromRTFLine(str, p) Then Data.Data.Add(p)
        Next
        Data.Data.Sort()
    End Sub

    Private Sub txtData_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtData.TextChanged
        ConstructDataFromRTF(txtData.Text)
        Me.OnDataChanged()
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        Data.Name = txtName.Text
        Me.OnDataChanged()
    End Sub

End Class
