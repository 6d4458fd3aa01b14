' Turns the TLEData items held as Tags on the list view's rows into a chart, property-grid views,
' a beam plot, delimited export text and report variables, and imports new TLEs by NORAD number.
' UpdateChart reads a dictionary of named item lists from the chart's Tag. It relies on
' RetrieveChartValue and RetrieveChartTypeName, which share toolChartType's selected index with
' RetrieveChartValueString, so the three Select Case tables must stay aligned. DrawBeamPlot either
' draws precomputed orbit lines or, in timer mode, grows a per-item track kept in lstLineData
' through AddLineDataPoint and FindLineData. ConstructLocalVariables reads the property grids, so
' its output reflects whatever DrawInputResultData last put there.
Imports ZendaDor.TLEModel
Imports ZendaDor.Conversion
Imports ZendaDor.CoordSystem
Imports ZendaDor.Math
Imports ZendaDor.ErrorHandling
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class frmAnalysis_TLE
    Inherits frmDock

    ''' <summary>
    ''' Rebuilds every series from the dictionary in the chart's Tag, with one line series per key.
    ''' It then shows either the chart or a message panel, depending on whether any series exist.
    ''' </summary>
    Private Sub UpdateChart()
        Dim strError As String = ""

        ' If the Tag holds anything else, nothing is cleared, so the empty-data check below sees
        ' whatever series the chart already has.
        If (TypeOf ctrlChart.Tag Is Dictionary(Of String, List(Of TLEData))) Then
            Dim ds As Dictionary(Of String, List(Of TLEData)) = ctrlChart.Tag

            ' First clear the chart
            ctrlChart.Legends.Clear()
            ctrlChart.Series.Clear()

            ' Without a chart area, no axis title, legend or series is set, so the series count
            ' stays zero and the empty-data message appears.
            If ctrlChart.ChartAreas.Count > 0 Then
                ctrlChart.ChartAreas(0).AxisY.Title = RetrieveChartTypeName()
                ' Legend index 0 means no legend; the legends were just cleared, so none is shown.
                ' Indexes 1 to 8 pick a docking edge and alignment, and any other index keeps the
                ' default docking.
                If ds.Count > 0 AndAlso Not toolChartLegend.SelectedIndex = 0 Then
                    Dim objLegend As Legend = Nothing

                    objLegend = ctrlChart.Legends.Add("Default")
                    objLegend.Font = Font
                    objLegend.DockedToChartArea = ctrlChart.ChartAreas(0).Name
                    Select Case toolChartLegend.SelectedIndex
                        Case 1
                            objLegend.Docking = Docking.Top
                            objLegend.Alignment = StringAlignment.Center
                        Case 2
                            objLegend.Docking = Docking.Top
                            objLegend.Alignment = StringAlignment.Far
                        Case 3
                            objLegend.Docking = Docking.Right
                            objLegend.Alignment = StringAlignment.Center
                        Case 4
                            objLegend.Docking = Docking.Bottom
                            objLegend.Alignment = StringAlignment.Far
                        Case 5
                            objLegend.Docking = Docking.Bottom
                            objLegend.Alignment = StringAlignment.Center
                        Case 6
                            objLegend.Docking = Docking.Bottom
                            objLegend.Alignment = StringAlignment.Near
                        Case 7
                            objLegend.Docking = Docking.Left
                            objLegend.Alignment = StringAlignment.Center
                        Case 8
                            objLegend.Docking = Docking.Top
                            objLegend.Alignment = StringAlignment.Near
                    End Select
                End If

                ' Series names come from dictionary keys, so they are unique, as Series.Add
                ' requires.
                For Each kv As KeyValuePair(Of String, List(Of TLEData)) In ds
                    Dim objSeries As Series = ctrlChart.Series.Add(kv.Key)

                    objSeries.ChartType = SeriesChartType.Line
                    objSeries.MarkerStyle = MarkerStyle.Circle
                    objSeries.XValueType = ChartValueType.DateTime
                    objSeries.YValueType = ChartValueType.Double

                    For Each objItem As TLEData In kv.Value
                        Dim dbl As Double = RetrieveChartValue(objItem)
                        ' X is the epoch as an OLE Automation date, a Double counting days, so
                        ' noon on a given day ends in .5. Y is the quantity chosen in
                        ' toolChartType.
                        Dim dataPoint As New DataPoint(objItem.objData.Epoch.ToOADate, dbl)
                        ' Keeps the source item attached to the point, so anything reading the
                        ' point can reach the satellite it came from.
                        dataPoint.Tag = objItem

                        objSeries.Points.Add(dataPoint)
                    Next

                    ' A line series joins points in collection order, and the list order need not
                    ' follow the epoch, so the points are sorted by X to avoid zig-zag lines.
                    objSeries.Sort(PointSortOrder.Ascending, "X")
                Next
            End If
        End If

        If ctrlChart.Series.Count = 0 Then strError = "No data to plot. Please add TLE data into your analysis."

        'Display the error message if there is one.
        If strError = "" Then
            ' Panel1 holds the message label. A successful build collapses it and shows the second
            ' panel, and an error does the reverse.
            splitHistoric.Panel1Collapsed = True
            splitHistoric.Panel2Collapsed = False
        Else
            lblCompatibilityHistoric.Text = strError
            splitHistoric.Panel1Collapsed = False
            splitHistoric.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Rounds to two decimals and appends the unit that matches the chart type, so 12.3456 with
    ''' index 3 gives "12.35 km". Math.Round rounds midpoints to even, so 0.125 gives 0.12. Indexes
    ''' 4 to 9 get no unit, and any index outside 0 to 11 returns Nothing.
    ''' </summary>
    Private Function RetrieveChartValueString(dblValue As Double) As String
        dblValue = System.Math.Round(dblValue, 2)

        Select Case toolChartType.SelectedIndex
            Case 0
                Return dblValue & " deg. E"
            Case 1
                Return dblValue & " deg. E"
            Case 2
                Return dblValue & " deg. N"
            Case 3
                Return dblValue & " km"
            Case 4
                Return dblValue.ToString
            Case 5
                Return dblValue.ToString
            Case 6
                Return dblValue.ToString
            Case 7
                Return dblValue.ToString
            Case 8
                Return dblValue.ToString
            Case 9
                Return dblValue.ToString
            Case 10
                Return dblValue & " km"
            Case 11
                Return dblValue & " km"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Maps the selected chart type to one number for an item. Most cases read objResultEpoch, the
    ''' position computed at the TLE's own epoch. An unknown index yields 0, so such points plot on
    ''' the axis rather than failing.
    ''' </summary>
    Private Function RetrieveChartValue(objResult As TLEData) As Double
        Select Case toolChartType.SelectedIndex
            Case 0
                ' For geostationary items, index 0 uses the nominal orbital position at the epoch.
                ' For all other items it returns the same computed longitude as index 1.
                If objResult.objData.IsGeoStationary Then
                    Return objResult.objData.GetNominalPosition(objResult.objData.Epoch)
                Else
                    Return objResult.objResultEpoch.Longitude(Output.type.deg)
                End If
            Case 1
                Return objResult.objResultEpoch.Longitude(Output.type.deg)
            Case 2
                Return objResult.objResultEpoch.Latitude(Output.type.deg)
            Case 3
                Return objResult.objResultEpoch.Altitude
            Case 4
                Return objResult.objResultEpoch.r.X
            Case 5
                Return objResult.objResultEpoch.r.Y
            Case 6
                Return objResult.objResultEpoch.r.Z
            Case 7
                Return objResult.objResultEpoch.v.X
            Case 8
                Return objResult.objResultEpoch.v.Y
            Case 9
                Return objResult.objResultEpoch.v.Z
            Case 10
                ' Geostationary items plot the computed altitude under both Apogee (10) and
                ' Perigee (11). Other items take Item1 or Item2 of GetApogeePerigee at the epoch.
                If objResult.objData.IsGeoStationary Then
                    Return objResult.objResultEpoch.Altitude
                Else
                    Return objResult.objData.GetApogeePerigee(objResult.objData.Epoch).Item1
                End If
            Case 11
                If objResult.objData.IsGeoStationary Then
                    Return objResult.objResultEpoch.Altitude
                Else
                    Return objResult.objData.GetApogeePerigee(objResult.objData.Epoch).Item2
                End If
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Supplies the Y-axis title for the current chart type. Its indexes mirror RetrieveChartValue,
    ''' and an out-of-range index gives Nothing.
    ''' </summary>
    Private Function RetrieveChartTypeName() As String
        Select Case toolChartType.SelectedIndex
            Case 0
                Return "Orb. Pos. (deg. E)"
            Case 1
                Return "Longitude (deg. E)"
            Case 2
                Return "Latitude (deg. N)"
            Case 3
                Return "Altitude (km)"
            Case 4
                Return "X"
            Case 5
                Return "Y"
            Case 6
                Return "Z"
            Case 7
                Return "XDOT"
            Case 8
                Return "YDOT"
            Case 9
                Return "ZDOT"
            Case 10
                Return "Apogee"
            Case 11
                Return "Perigee"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Linear search by reference identity, not by value, so two distinct TLEData objects with
    ''' equal contents get separate tracks. Returns Nothing when the item has no track yet.
    ''' </summary>
    Private Function FindLineData(objData As TLEData) As ItemLineData
        For Each objLine As ItemLineData In lstLineData
            If objLine.objData Is objData Then Return objLine
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps at most one ItemLineData per TLEData, creating and registering it on the first point.
    ''' Each call therefore extends that item's track by one point and returns the track.
    ''' </summary>
    Private Function AddLineDataPoint(objData As TLEData, ptRad As PointF) As ItemLineData
        Dim objLine As ItemLineData = FindLineData(objData)

        If objLine Is Nothing Then
            objLine = New ItemLineData(objData)
            lstLineData.Add(objLine)
        End If
        objLine.AddPoint(ptRad)

        Return objLine
    End Function

    ''' <summary>
    ''' The columns are built in a collection bound to a throwaway ListView, then cloned into lv.
    ''' Each clone's Name is set explicitly so the column keys carry over. The icon column has empty
    ''' text, which ExportData uses to leave it out of the export.
    ''' </summary>
    Private Sub LV_Initialize(lv As ListView)
        Dim columns As New ListView.ColumnHeaderCollection(New ListView)

        columns.Add("icon", "", 20)
        columns.Add("sat_name", "Satellite Name", 200)
        columns.Add("long_nom", "Orb. Pos.", 70)
        columns.Add("norad", "NORAD Number", 95)
        columns.Add("cospar", "COSPAR Number", 95)
        columns.Add("epoch", "Epoch Date (UTC)", 175)

        'Add to the columns.
        For Each ch As ColumnHeader In columns
            Dim clone As ColumnHeader = ch.Clone

            clone.Name = ch.Name
            lv.Columns.Add(clone)
        Next
    End Sub

    ''' <summary>
    ''' Fills the input and result grids only when exactly one row is selected and its Tag is
    ''' TLEData. Every other case sets a message, and the initial text is overwritten on every
    ''' branch.
    ''' </summary>
    Private Sub DrawInputResultData()
        Dim strError As String = "An error occurred."
        Dim objData As TLEData = Nothing

        If lv.SelectedItems.Count = 1 Then
            If TypeOf (lv.SelectedItems(0).Tag) Is TLEData Then
                objData = lv.SelectedItems(0).Tag
                strError = ""
            Else
                strError = "Selected item is of incorrect form."
            End If
        ElseIf lv.SelectedItems.Count > 1 Then
            strError = "Multiple items selected"
        Else
            strError = "No item selected."
        End If

        If strError = "" Then
            groupData.Text = "Input / Result Data for " & objData.objData.SatelliteName
            ' New wrapper objects are built on each call. ConstructLocalVariables later reads them
            ' back from these grids.
            pgInput.SelectedObject = New InputData(objData.objData)

            'Set the epoch result data.
            If objData.objResultEpoch.IsError Then
                lblResultEpochCompatibility.Text = "The following error occurred: " & objData.objResultEpoch.ErrorString
                splitResultEpoch.Panel2Collapsed = True
                splitResultEpoch.Panel1Collapsed = False
            Else
                splitResultEpoch.Panel1Collapsed = True
                splitResultEpoch.Panel2Collapsed = False
            End If
            ' The epoch result is tied to the TLE's epoch, while the custom result below is tied
            ' to the item's dCustom time.
            pgResultEpoch.SelectedObject = New ResultData(objData.objData, objData.objResultEpoch, objData.objData.Epoch)

            'Set the custom result data.
            If objData.objResultCustom.IsError Then
                lblResultCustomCompatibility.Text = "The following error occurred: " & objData.objResultCustom.ErrorString
                splitResultCustom.Panel2Collapsed = True
                splitResultCustom.Panel1Collapsed = False
            Else
                splitResultCustom.Panel1Collapsed = True
                splitResultCustom.Panel2Collapsed = False
            End If
            pgResultCustom.SelectedObject = New ResultData(objData.objData, objData.objResultCustom, objData.dCustom)

            splitResult.Panel2Collapsed = False
            splitResult.Panel1Collapsed = True
        Else
            lblCompatibilityResult.Text = strError
            splitResult.Panel1Collapsed = False
            splitResult.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Recomputes each item's custom-time result at curTimeUTC. Passing True skips the orbit-line
    ''' recalculation and the wait cursor, though the cursor is still reset to Default at the end.
    ''' </summary>
    Private Sub UpdateCustomResultData(Optional blnIgnoreOrbitLines As Boolean = False)
        'Only show the wait cursor if we are also updating the orbit lines
        If Not blnIgnoreOrbitLines Then Cursor = Cursors.WaitCursor

        For Each lvItem As ListViewItem In lv.Items
            If lvItem.Tag IsNot Nothing AndAlso TypeOf lvItem.Tag Is TLEData Then
                Dim objData As TLEData = lvItem.Tag
                objData.UpdateCustom(curTimeUTC, Nothing)
                ' The past and future orbit counts come from the numeric boxes and are converted
                ' to Int32, which rounds any fraction to the nearest even whole number.
                If Not blnIgnoreOrbitLines Then objData.UpdateOrbitLines(Convert.ToInt32(numOrbitsPast.Value), Convert.ToInt32(numOrbitsFuture.Value), Nothing)
            End If
        Next

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Recomputes only the orbit lines, with the same past and future counts as
    ''' UpdateCustomResultData.
    ''' </summary>
    Private Sub UpdateOrbitLineData()
        For Each lvItem As ListViewItem In lv.Items
            If lvItem.Tag IsNot Nothing AndAlso TypeOf lvItem.Tag Is TLEData Then
                Dim objData As TLEData = lvItem.Tag
                objData.UpdateOrbitLines(Convert.ToInt32(numOrbitsPast.Value), Convert.ToInt32(numOrbitsFuture.Value), Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears the plot, collects one satellite point per TLEData row, then adds all objects in a
    ''' single AddData call and forces a repaint. In timer mode each call appends the current point
    ''' to the item's accumulated track and draws that track. Otherwise the precomputed orbit line
    ''' is drawn when chkPlotLine is checked.
    ''' </summary>
    Private Sub DrawBeamPlot(Optional blnTimer As Boolean = False)
        If Not blnTimer Then Cursor = Cursors.WaitCursor

        ctrlBeamPlot.plot.Clear(True)

        Dim lstPlotData As New List(Of ctrlBeamPlot.pObject)

        For Each lvItem As ListViewItem In lv.Items
            ' Rows without a TLEData Tag contribute nothing to the plot.
            If Not (lvItem.Tag Is Nothing OrElse TypeOf lvItem.Tag IsNot TLEData) Then
                Dim objData As TLEData = lvItem.Tag
                Dim ptData As ctrlBeamPlot.pPoint = objData.ToSatellitePoint
                Dim ptViewPosition As PointF?

                If ptData IsNot Nothing Then lstPlotData.Add(ptData)

                ' With several rows selected, the last selected row in list order ends up as the
                ' plot selection and recentre target. SelectedObject may be set to Nothing when
                ' that row has no point.
                If lvItem.Selected Then
                    ctrlBeamPlot.plot.SelectedObject = ptData
                    ctrlBeamPlot.statusLabel.Text = "Satellite Name: " & objData.objData.SatelliteName

                    If chkRecentre.Checked Then
                        ptViewPosition = objData.ToViewPosition
                        If ptViewPosition.HasValue Then
                            ' Both the master and the current view positions move, so the view
                            ' centres on the selected satellite.
                            ctrlBeamPlot.plot.MasterViewPosition = ptViewPosition.Value
                            ctrlBeamPlot.plot.ViewPosition = ptViewPosition.Value
                        End If
                    End If
                End If

                ' lstLineData is not cleared here, so in timer mode tracks keep growing by one
                ' point per call and item.
                If blnTimer Then
                    If ptData IsNot Nothing Then
                        Dim objLineData As ItemLineData = AddLineDataPoint(objData, ptData.pt)
                        If objLineData IsNot Nothing Then lstPlotData.Add(objLineData.ToLine(lvItem.Selected))
                    End If
                Else
                    If chkPlotLine.Checked Then
                        Dim objLineData As ctrlBeamPlot.pLine = objData.ToOrbitLine(lvItem.Selected)
                        If objLineData IsNot Nothing Then lstPlotData.Add(objLineData)
                    End If
                End If
            End If
        Next
        ctrlBeamPlot.plot.AddData(lstPlotData)

        'Force a redraw of the plot.
        ctrlBeamPlot.plot.Invalidate()

        If Not blnTimer Then Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Space-Track import is enabled only when both the stored username and password are non-empty.
    ''' Report and set-time-to-epoch need exactly one selected TLEData row, the same condition under
    ''' which DrawInputResultData fills the grids.
    ''' </summary>
    Private Sub UpdateButtons()
        toolRemove.Enabled = lv.SelectedItems.Count > 0
        toolImportTLE.Enabled = Not Options.Options.SpaceTrackUsername = "" AndAlso Not Options.Options.SpaceTrackPassword = ""
        toolSetTime.Enabled = Not timer.Enabled AndAlso Not blnPaused
        toolRemoveAll.Enabled = lv.Items.Count > 0

        toolReport.Enabled = lv.SelectedItems.Count = 1 AndAlso TypeOf (lv.SelectedItems(0).Tag) Is TLEData
        mnuSetTimeEpoch.Enabled = toolReport.Enabled
    End Sub

    ''' <summary>
    ''' Three states drive the buttons. Stopped (timer off, not paused) enables Start and edit mode.
    ''' Running enables Pause and Stop. Paused enables Start and Stop. Date, time and orbit settings
    ''' are editable only when stopped.
    ''' </summary>
    Private Sub UpdateTimerButtons()
        Dim blnEditMode As Boolean = Not timer.Enabled AndAlso Not blnPaused

        btnStart.Enabled = Not timer.Enabled OrElse blnPaused
        btnPause.Enabled = timer.Enabled AndAlso Not blnPaused
        btnStop.Enabled = timer.Enabled OrElse blnPaused

        dtDate.Enabled = blnEditMode
        dtTime.Enabled = blnEditMode
        chkPlotLine.Enabled = blnEditMode
        numOrbitsPast.Enabled = blnEditMode
        numOrbitsFuture.Enabled = blnEditMode

        ' UpdateButtons is called because toolSetTime depends on the same timer and pause state.
        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Renders the chart to PNG in memory and decodes it into a Bitmap for the report.
    ''' </summary>
    Private Function ChartToImage() As Image
        Using ms As New MemoryStream
            ctrlChart.SaveImage(ms, ChartImageFormat.Png)
            Return New Bitmap(ms)
        End Using
    End Function

    ''' <summary>
    ''' Builds the placeholder-to-value table for the report. Image values come first and always
    ''' win, because later tables add only keys not yet present.
    ''' </summary>
    Private Function ConstructLocalVariables() As Dictionary(Of String, String)
        Dim ds As New Dictionary(Of String, String)

        'Add the images to the report.
        ds.Add("IMAGE", Main.ToRTFImageString(ctrlBeamPlot.ToImage(650, 650), 9750, 9750, True))
        ds.Add("IMAGESMALL", Main.ToRTFImageString(ctrlBeamPlot.ToImage(325, 325), 4875, 4875, True))
        ds.Add("IMAGELARGE", Main.ToRTFImageString(ctrlBeamPlot.ToImage(1300, 1300), 19500, 19500, True))

        Dim bmpChart As Image = ChartToImage()
        Dim iWidth As Int32
        Dim iHeight As Int32

        ' Scales the chart so its longer side is 650 px while keeping its aspect ratio. An 800x400
        ' chart gives 650x325, or 9750x4875 twips. A square chart takes the Else branch and gives
        ' 650x650, and fractional results are rounded when assigned to Int32.
        If bmpChart.Width > bmpChart.Height Then
            iWidth = 650
            iHeight = 650 * bmpChart.Height / bmpChart.Width
        Else
            iHeight = 650
            iWidth = 650 * bmpChart.Width / bmpChart.Height
        End If
        ds.Add("CHART", Main.ToRTFImageString(bmpChart, iWidth * 15, iHeight * 15))

        ' Grid values are added only for a single selection. They reflect whatever
        ' DrawInputResultData last set, not a fresh computation.
        If lv.SelectedItems.Count = 1 Then
            'Retrieve the input data string table.
            If pgInput.SelectedObject IsNot Nothing AndAlso TypeOf pgInput.SelectedObject Is InputData Then
                Dim ds1 As Dictionary(Of String, String) = DirectCast(pgInput.SelectedObject, InputData).ReportVariables
                For Each kv As KeyValuePair(Of String, String) In ds1
                    If Not ds.ContainsKey(kv.Key) Then
                        ds.Add(kv.Key, kv.Value)
                    End If
                Next
            End If

            'Retrieve the result epoch data string table. 
            If pgResultEpoch.SelectedObject IsNot Nothing AndAlso TypeOf pgResultEpoch.SelectedObject Is ResultData Then
                ' The epoch and custom tables are requested with different suffixes, "_EPOCH" and
                ' "_CUSTOM". Because of the ContainsKey check, a key repeated across tables keeps
                ' its first value.
                Dim ds1 As Dictionary(Of String, String) = DirectCast(pgResultEpoch.SelectedObject, ResultData).ReportVariables("_EPOCH")

                For Each kv As KeyValuePair(Of String, String) In ds1
                    If Not ds.ContainsKey(kv.Key) Then
                        ds.Add(kv.Key, kv.Value)
                    End If
                Next
            End If

            'Retrieve the result custom data string table.
            If pgResultCustom.SelectedObject IsNot Nothing AndAlso TypeOf pgResultCustom.SelectedObject Is ResultData Then
                Dim ds1 As Dictionary(Of String, String) = DirectCast(pgResultCustom.SelectedObject, ResultData).ReportVariables("_CUSTOM")
                For Each kv As KeyValuePair(Of String, String) In ds1
                    If Not ds.ContainsKey(kv.Key) Then
                        ds.Add(kv.Key, kv.Value)
                    End If
                Next
            End If
        End If

        Return ds
    End Function

    ''' <summary>
    ''' Method which builds the analysis data as delimited text.
    ''' </summary>
    ''' <param name="Delimiter">The delimiter to use for the file.</param>
    Private Function ExportData(Delimiter As String) As String
        Dim lstRows As New List(Of String)     'The collection of rows to save.
        Dim lstColumns As New List(Of String)

        Dim objData As TLEData
        Dim objEpochResult As ResultData
        Dim objCustomResult As ResultData

        'Add the header row.
        'First the ListView columns.
        For Each objColumn As ColumnHeader In lv.Columns
            ' Only titled columns are exported, which leaves out the untitled icon column.
            If objColumn.Text <> "" Then
                lstColumns.Add(objColumn.Text)
            End If
        Next

        'Then the result columns.
        lstColumns.Add("Longitude (deg. E)")
        lstColumns.Add("Latitude (deg. N)")
        lstColumns.Add("Altitude (km)")
        lstColumns.Add("X")
        lstColumns.Add("Y")
        lstColumns.Add("Z")
        lstColumns.Add("XDOT")
        lstColumns.Add("YDOT")
        lstColumns.Add("ZDOT")
        lstColumns.Add("GSO Longitude (calculated deg. E)")
        lstColumns.Add("Apogee (calculated km)")
        lstColumns.Add("Perigee (calculated km)")
        lstColumns.Add("Custom Date (UTC)")
        lstColumns.Add("Longitude (deg. E)")
        lstColumns.Add("Latitude (deg. N)")
        lstColumns.Add("Altitude (km)")
        lstColumns.Add("X")
        lstColumns.Add("Y")
        lstColumns.Add("Z")
        lstColumns.Add("XDOT")
        lstColumns.Add("YDOT")
        lstColumns.Add("ZDOT")
        lstColumns.Add("GSO Longitude (calculated deg. E)")
        lstColumns.Add("Apogee (calculated km)")
        lstColumns.Add("Perigee (calculated km)")
        ' The header's column titles are joined without escaping, so a title containing the
        ' delimiter would split the header.
        lstRows.Add(Join(lstColumns.ToArray, Delimiter))

        For Each lvItem As ListViewItem In lv.Items
            'Reinitialize the line data
            lstColumns.Clear()
            ' Filters columns with the same non-empty-text rule as the header. It indexes SubItems
            ' by column position, so each row needs a subitem for every column.
            For i As Integer = 0 To lv.Columns.Count - 1
                If lv.Columns(i).Text <> "" Then
                    lstColumns.Add(lvItem.SubItems(i).Text)
                End If
            Next

            ' Rows whose Tag is not TLEData export only the list-view fields and are shorter than
            ' the header.
            If TypeOf lvItem.Tag Is TLEData Then
                objData = lvItem.Tag

                'Add the epoch result and then the custom result.
                If objData.objResultEpoch.IsError Then
                    ' Twelve placeholders keep an errored epoch result aligned with its twelve
                    ' header fields.
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                Else
                    objEpochResult = New ResultData(objData.objData, objData.objResultEpoch, objData.objData.Epoch)
                    lstColumns.Add(objEpochResult.Longitude)
                    lstColumns.Add(objEpochResult.Latitude)
                    lstColumns.Add(objEpochResult.Altitude)
                    lstColumns.Add(objEpochResult.X)
                    lstColumns.Add(objEpochResult.Y)
                    lstColumns.Add(objEpochResult.Z)
                    lstColumns.Add(objEpochResult.XDOT)
                    lstColumns.Add(objEpochResult.YDOT)
                    lstColumns.Add(objEpochResult.ZDOT)
                    lstColumns.Add(objEpochResult.LongitudeCalculated)
                    lstColumns.Add(objEpochResult.ApogeeCalculated)
                    lstColumns.Add(objEpochResult.PerigeeCalculated)
                End If

                'Add the date.
                lstColumns.Add(Replace(objData.dCustom.ToUniversalTime.ToString("F"), Delimiter, ""))
                ' Twelve placeholders keep an errored custom result aligned, as for the epoch
                ' result.
                If objData.objResultCustom.IsError Then
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                    lstColumns.Add("-")
                Else
                    objCustomResult = New ResultData(objData.objData, objData.objResultCustom, objData.dCustom)
                    lstColumns.Add(objCustomResult.Longitude)
                    lstColumns.Add(objCustomResult.Latitude)
                    lstColumns.Add(objCustomResult.Altitude)
                    lstColumns.Add(objCustomResult.X)
                    lstColumns.Add(objCustomResult.Y)
                    lstColumns.Add(objCustomResult.Z)
                    lstColumns.Add(objCustomResult.XDOT)
                    lstColumns.Add(objCustomResult.YDOT)
                    lstColumns.Add(objCustomResult.ZDOT)
                    lstColumns.Add(objCustomResult.LongitudeCalculated)
                    lstColumns.Add(objCustomResult.ApogeeCalculated)
                    lstColumns.Add(objCustomResult.PerigeeCalculated)
                End If
            End If

            lstRows.Add(Join(lstColumns.ToArray, Delimiter))    'Add the line data.
        Next

        'Prepare the file contents.
        Return Join(lstRows.ToArray, vbCrLf)
    End Function

    ''' <summary>
    ''' With nothing selected, asks for one NORAD number. Otherwise it gathers the NORAD numbers of
    ''' the selected TLEData rows in a HashSet, so several rows for one satellite are fetched once.
    ''' Each TLE that comes back becomes a new row.
    ''' </summary>
    Private Sub ImportLatestTLE()
        Dim blnImport As Boolean = False
        Dim hsNORADs As New HashSet(Of String)
        Dim strNORADDefault As String = "00000"

        'See if the user wishes to import for every satellite or a specific one.
        If lv.SelectedItems.Count = 0 Then
            'Ask for the NORAD Number.
            Using frmInput As New frmInputText
                frmInput.Initialize("Space-Track TLE Retrieval", "NORAD Number", strNORADDefault, "TLE_NORAD")
                ' The validation handler is attached only while the dialog is shown and removed
                ' before disposal.
                AddHandler frmInput.ValidateData, AddressOf frmInput_ValidateData
                If frmInput.ShowDialog = Windows.Forms.DialogResult.OK Then
                    hsNORADs.Add(frmInput.Data)
                    blnImport = True
                End If
                RemoveHandler frmInput.ValidateData, AddressOf frmInput_ValidateData
            End Using
        Else
            For Each lvItem As ListViewItem In lv.SelectedItems
                If TypeOf (lvItem.Tag) Is TLEData Then
                    Dim objData As TLEData = lvItem.Tag
                    hsNORADs.Add(objData.objData.NoradNumber)
                End If
            Next

            ' A selection with no TLEData rows leaves the set empty and skips the import.
            If hsNORADs.Count > 0 Then blnImport = True
        End If

        'Check to see if we can import.
        If blnImport Then
            Try
                Cursor = Cursors.WaitCursor
                Dim lstItems As New List(Of ListViewItem)

                For Each strNORAD As String In hsNORADs
                    ' Each fetch blocks the UI thread until it completes. The token comes from a
                    ' fresh source that is never cancelled, so a fetch ends only on completion or
                    ' failure.
                    Dim objTLE As TLE = Main.DB_SPACETRACK.RetrieveTLE(strNORAD, New Threading.CancellationTokenSource().Token).GetAwaiter().GetResult()
                    ' A missing TLE shows a message for that number and the loop moves on to the
                    ' rest.
                    If objTLE Is Nothing Then
                        Main.MessageBox(Me, "frmAnalysis_TLE.ImportLatestTLE.None", "No TLE Data Found", frmMessage.enumMessage.typExclamation, "No TLE data was found for NORAD Number: '" & strNORAD & "'.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                    Else
                        Dim lvItem As ListViewItem = CreateLVItemFromTLE(lv, objTLE)
                        If lvItem IsNot Nothing Then lstItems.Add(lvItem)
                    End If
                Next

                ' New rows are added in one batch only after the loop. An exception mid-loop
                ' therefore leaves out the rows fetched before it.
                If lstItems.Count > 0 Then
                    lv.BeginUpdate()
                    lv.Items.AddRange(lstItems.ToArray)
                    lv.EndUpdate()
                    ' The selection is cleared so that only the first imported row is selected and
                    ' scrolled into view before the chart is redrawn.
                    lv.SelectedItems.Clear()

                    lstItems(0).Selected = True
                    lstItems(0).EnsureVisible()

                    'Automatically draw the chart.
                    DrawChart()
                End If
            Catch ex As ErrorHandling.HandledError
                ' HandledError carries its own message text, while any other exception is reported
                ' with its Message.
                Main.MessageBox(Me, "frmAnalysis_TLE.ImportLatestTLE.Error", "Error Retrieving TLE Data", frmMessage.enumMessage.typError, ex.strMessage, frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Catch ex As System.Exception
                Main.MessageBox(Me, "frmAnalysis_TLE.ImportLatestTLE.Error", "Error Retrieving TLE Data", frmMessage.enumMessage.typError, "The following error occurred attempting to retrieve TLE data: '" & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Finally
                ' The cursor returns to Default whether the import succeeded or failed.
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
End Class
