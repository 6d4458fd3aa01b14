' A user control that plots antenna gain in dBi against longitude along the geostationary arc for
' a list of diagrams, each wrapping a space-station gain source. Callers fill Data and then call
' RefreshPlot, which turns each diagram into a curve plus obscured-zone shading, rescales the Y
' axis to the points and shows a legend only when there is more than one curve. Toolbar handlers
' drive zoom, view reset, clipboard copy and title editing. Mouse movement reports every diagram's
' gain at the longitude under the cursor in the status bar.
Imports ZendaDor.AGGSO_SpaceStation

Public Class ctrlAGGSOViewer

    ''' <summary>
    ''' Diagrams to display. plot.Data is rebuilt from this list only in RefreshPlot, so edits here
    ''' show nothing until that call.
    ''' </summary>
    Public Data As New List(Of Diagram)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The X axis is fixed to the whole 0–360 longitude circle. ChrW(&H2008) is a punctuation
        ' space placed between the degree sign and the E.
        plot.XAxis.Range = New PointF(0, 360)
        plot.XAxis.View = New PointF(0, 360)
        plot.XAxis.Title = "Longitude (°" & ChrW(&H2008) & "E)"
        plot.YAxis.Title = "Gain (dBi)"


    End Sub

    Public Sub Clear()
        plot.Clear()
    End Sub

    Public Sub SetTitle(ByVal Str As String)
        plot.Title = Str
    End Sub

    Public Sub RefreshPlot()
        ' Both lists are emptied first so a refresh replaces the previous curves instead of
        ' appending to them. Obscured zones are added only for diagrams whose data set succeeded,
        ' so a failing diagram shows neither a curve nor a zone.
        plot.Data.Clear()
        plot.Custom.Clear()
        For Each diag As Diagram In Data
            Dim ds As ctrlAntennaPlot.DataSet = diag.ToAntennaPlotData()
            If ds IsNot Nothing Then
                plot.Data.Add(ds)
                Dim custs As List(Of ctrlAntennaPlot.AntennaCustomObject) = diag.ToAntennaPlotCustomObject
                If custs IsNot Nothing Then
                    plot.Custom.AddRange(custs)
                End If
            End If
        Next

        ' This runs after the curves are added because ResetYAxis reads plot.Data.
        ResetYAxis()
        plot.ShowLegend = plot.Data.Count > 1
        plot.Invalidate()
    End Sub

    ''' <summary>
    ''' Fits the Y axis to all plotted points with 10% of the span as padding on each side. For
    ''' gains from -5 to 35, diff is 40 and the axis runs from -9 to 39. A flat curve at 10 gets
    ''' diff forced to 1, giving 9.9 to 10.1. With no points the axis is left unchanged.
    ''' </summary>
    Private Sub ResetYAxis()
        'Min and Max Y of the plots
        Dim minY As Single?
        Dim maxY As Single?

        For Each ds As ctrlAntennaPlot.DataSet In plot.Data
            For Each pt As PointF In ds.Data
                ' The Is Nothing test comes first because comparing an empty nullable gives
                ' Nothing rather than True.
                If minY Is Nothing OrElse minY > pt.Y Then minY = pt.Y
                If maxY Is Nothing OrElse maxY < pt.Y Then maxY = pt.Y
            Next
        Next

        If maxY IsNot Nothing AndAlso minY IsNot Nothing Then
            Dim diff As Single = maxY.Value - minY.Value

            'prevent error
            If diff = 0.0F Then
                diff = 1.0F
            End If

            Dim YMin As Single = minY.Value - CSng(diff * 0.1)
            Dim YMax As Single = maxY.Value + CSng(diff * 0.1)
            plot.YAxis.Range = New PointF(YMin, YMax)
            plot.YAxis.View = New PointF(YMin, YMax)
        End If
    End Sub

    Private Sub toolTitle_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolTitle.DropDownOpening
        ' Copies the plot's title state onto the check mark before the menu is shown.
        toolTitleShow.Checked = plot.ShowTitle
    End Sub

    ''' <summary>
    ''' One handler serves every toolbar item. It splits buttons from menu items by type and then
    ''' dispatches on the sender's Name.
    ''' </summary>
    Private Sub tool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolZoomOut.Click, toolZoomIn.Click, toolResetView.Click, toolClipboard.Click, toolTitleShow.Click, toolTitleEdit.Click

        If TypeOf sender Is ToolStripButton Then
            Select Case DirectCast(sender, ToolStripButton).Name
                Case toolZoomIn.Name
                    plot.ZoomIn(Nothing)
                    plot.Invalidate()

                Case toolZoomOut.Name
                    plot.ZoomOut(Nothing)
                    plot.Invalidate()

                Case toolResetView.Name
                    plot.resetView()

                Case toolClipboard.Name
                    plot.ToClipBoard()
            End Select
        ElseIf TypeOf sender Is ToolStripMenuItem Then
            Select Case DirectCast(sender, ToolStripMenuItem).Name
                Case toolTitleShow.Name
                    ' The new visibility is the inverse of the check mark that DropDownOpening
                    ' copied from plot.ShowTitle.
                    plot.ShowTitle = Not toolTitleShow.Checked
                    plot.Invalidate()

                Case toolTitleEdit.Name
                    Using frm As New frmInputText
                        ' The dialog is prefilled with the current title, and only OK applies the
                        ' edit.
                        frm.Initialize("Title: " & plot.Title, "Rename Title:", plot.Title, "")
                        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            plot.Title = frm.Data
                            plot.Invalidate()
                        End If
                    End Using
            End Select
        End If
    End Sub

    Private Sub plot_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles plot.MouseLeave
        statusPos.Text = ""
    End Sub

    Private Sub plot_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles plot.MouseMove
        ' Outside the plot area, or with no curves, the status text is left as it was; MouseLeave
        ' clears it.
        If plot.Data.Count > 0 AndAlso plot.IsInPlot(e.Location) Then

            Dim pos As PointF? = plot.ConvertScreenToValue(e.Location)
            If pos IsNot Nothing Then

                ' For example, a cursor at 123.456 gives "AG/GSO: 123.46° E. ".
                Dim str = "AG/GSO: " & Math.Round(pos.Value.X, 2) & "°" & ChrW(&H2008) & "E. "
                Dim lstStr As New List(Of String)


                ' Walks Data rather than plot.Data, so diagrams that failed to plot are still
                ' listed. A diagram whose source throws gets an error entry instead of stopping
                ' the others.
                For Each d As Diagram In Data
                    If d.Data Is Nothing Then Continue For
                    Try
                        Dim gain As Single? = d.Data.GainGSO(pos.Value.X)
                        If gain IsNot Nothing Then
                            lstStr.Add(d.Name & ": " & Math.Round(gain.Value, 2) & " dBi.")
                        Else
                            lstStr.Add(d.Name & ": (none)")
                        End If
                    Catch ex As AGGSO_SpaceStationException
                        lstStr.Add("Error: " & ex.Message)
                    End Try
                Next

                statusPos.Text = str & Join(lstStr.ToArray, " / ")


            Else
                statusPos.Text = ""
            End If
        End If
    End Sub


    ''' <summary>
    ''' Pairs a display name and pen colour with a gain source. strError keeps the message from the
    ''' last failed retrieval.
    ''' </summary>
    <Serializable()>
    Public Class Diagram
        Public Name As String
        Public Color As Color
        Public Data As interfaceSpaceStationAGGSO

        Public strError As String = ""
        Public Sub New(ByVal _Name As String, ByVal _color As Color, ByVal _data As interfaceSpaceStationAGGSO)
            Name = _Name
            Color = _color
            Data = _data
        End Sub

        ''' <summary>
        ''' Returns Nothing when retrieval failed or produced no list, which is how RefreshPlot
        ''' knows to skip the diagram.
        ''' </summary>
        Public Function ToAntennaPlotData() As ctrlAntennaPlot.DataSet
            Dim ds As New ctrlAntennaPlot.DataSet
            ds.Name = Name
            ds.pen.Color = Color
            ds.Data = RetrieveAntennaPlotData()
            ds.blnShowPoints = False

            If strError = "" AndAlso ds.Data IsNot Nothing Then
                Return ds
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' The obscured zone is a start and end longitude. When the start exceeds the end, the zone
        ''' wraps past 360 and is split in two: (350, 10) becomes 350–360 and 0–10.
        ''' </summary>
        Public Function ToAntennaPlotCustomObject() As List(Of ctrlAntennaPlot.AntennaCustomObject)
            Dim lst As New List(Of ctrlAntennaPlot.AntennaCustomObject)
            Dim pt As PointF? = Data.ObscuredZone
            If pt IsNot Nothing Then

                If pt.Value.X > pt.Value.Y Then
                    Dim obs As New ctrlAntennaPlot.ObscuredZone("Obscured Zone", New PointF(pt.Value.X, 360))
                    lst.Add(obs)

                    Dim obs2 As New ctrlAntennaPlot.ObscuredZone("Obscured Zone", New PointF(0, pt.Value.Y))
                    lst.Add(obs2)
                Else
                    Dim obs As New ctrlAntennaPlot.ObscuredZone("Obscured Zone", pt.Value)
                    lst.Add(obs)
                End If
            End If

            Return lst
        End Function
        ''' <summary>
        ''' A name that is empty or Nothing displays as "(none)".
        ''' </summary>
        Public Overrides Function ToString() As String
            If Name = "" Then
                Return "(none)"
            Else
                Return Name
            End If
        End Function
#Region "Obsolete"
        ''' <summary>
        ''' Samples every whole degree from 0 to 360 and adds the obscured-zone edges, so the curve
        ''' has points exactly at the zone boundaries. Sorting keeps the angles ascending for
        ''' drawing. A space-station error is stored in strError, and Nothing is returned.
        ''' </summary>
        Private Function RetrieveAntennaPlotData() As List(Of PointF)
            strError = ""

            Try

                Dim lstAngles As New List(Of Single)
                For i As Integer = 0 To 360
                    lstAngles.Add(CSng(i))
                Next

                Dim pt As PointF? = Nothing
                If Data IsNot Nothing Then pt = Data.ObscuredZone()
                If pt IsNot Nothing Then
                    lstAngles.Add(pt.Value.X)
                    lstAngles.Add(pt.Value.Y)
                End If

                lstAngles.Sort()

                Dim lstGain As List(Of Single?) = Nothing
                If Data IsNot Nothing Then lstGain = Data.lstGainGSO(lstAngles, Nothing, Nothing)
                If lstGain Is Nothing Then
                    Return Nothing
                Else
                    Dim lstData As New List(Of PointF)
                    ' Gains are matched to angles by index. Angles whose gain is Nothing are
                    ' dropped from the curve.
                    For i As Integer = 0 To lstAngles.Count - 1
                        If lstGain(i) IsNot Nothing Then
                            lstData.Add(New PointF(lstAngles(i), lstGain(i).Value))
                        End If
                    Next
                    Return lstData
                End If
            Catch ex As AGGSO_SpaceStationException
                strError = ex.Message
                Return Nothing
            End Try
        End Function

#End Region

    End Class

End Class
