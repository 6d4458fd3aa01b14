Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports ZendaDor.Conversion
Imports ZendaDor.ObserverPosition

Partial Public Class frmAnalysis_TLE

#Region "Support Types"

    ''' <summary>
    ''' Serializable bundle of the form's settings: analysis time, beam viewer and list data,
    ''' orbit-line options, animation rate and step, and chart choices. Without arguments the
    ''' defaults are the current UTC time, one orbit before and after, a refresh rate of 100 and a
    ''' step size of 60.
    ''' </summary>
    <Serializable()> Public Class InitObject
        ''' <summary>
        ''' Evaluated when each instance is constructed, so two objects made at different moments
        ''' hold different times.
        ''' </summary>
        Public curTimeUTC As Date = Now.ToUniversalTime
        Public objBeamData As ctrlBeamViewer.SaveData = Nothing
        Public objListData As ListViewData = Nothing
        Public chkShowOrbits As Boolean = True
        Public numOrbitsPast As Integer = 1
        Public numOrbitsFuture As Integer = 1
        Public chkReCentreView As Boolean = False
        Public intRefreshRate As Integer = 100
        Public intStepSize As Integer = 60
        Public intChartType As Integer = 0
        Public intChartLegendType As Integer = 1

        ''' <summary>
        ''' Leaves every field at its initialiser value above.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies each argument into the field of the same name; nothing is checked or converted.
        ''' </summary>
        Public Sub New(ByVal curTimeUTC As Date, ByVal objBeamData As ctrlBeamViewer.SaveData, ByVal objListData As ListViewData, ByVal chkShowOrbits As Boolean, ByVal numOrbitsPast As Integer, ByVal numOrbitsFuture As Integer, ByVal chkReCentreView As Boolean, ByVal intRefreshRate As Integer, ByVal intStepSize As Integer, ByVal intChartType As Integer, ByVal intChartLegendType As Integer)
            Me.curTimeUTC = curTimeUTC
            Me.objBeamData = objBeamData
            Me.objListData = objListData
            Me.chkShowOrbits = chkShowOrbits
            Me.numOrbitsPast = numOrbitsPast
            Me.numOrbitsFuture = numOrbitsFuture
            Me.chkReCentreView = chkReCentreView
            Me.intRefreshRate = intRefreshRate
            Me.intStepSize = intStepSize
            Me.intChartType = intChartType
            Me.intChartLegendType = intChartLegendType
        End Sub
    End Class

    ''' <summary>
    ''' One element set in the list (the list item's Tag): its results at epoch and at the
    ''' analysis time, and its orbit line (radians) around the analysis time.
    ''' </summary>
    <Serializable()> Public Class TLEData
        ''' <summary>
        ''' The model that does all propagation; every result below comes from its Propagate method.
        ''' </summary>
        Public objData As TLEModel.Data
        ''' <summary>
        ''' Computed once in the constructor and never refreshed, because the epoch of a set does
        ''' not change.
        ''' </summary>
        Public objResultEpoch As SatellitePosition
        ''' <summary>
        ''' Recomputed by UpdateCustom. It can hold a failed propagation (IsError), which
        ''' ToSatellitePoint and ToViewPosition check before using it.
        ''' </summary>
        Public objResultCustom As SatellitePosition
        Public dCustom As Date
        ''' <summary>
        ''' Starts empty, so ToOrbitLine returns Nothing until UpdateOrbitLines has run; it is
        ''' replaced wholesale rather than cleared.
        ''' </summary>
        Private lstOrbit As New List(Of PointF)

        ''' <summary>
        ''' Propagates twice, at the epoch and at the analysis time. Any exception from the model
        ''' leaves this constructor, and CreateLVItemFromTLE catches it to reject the set.
        ''' </summary>
        Public Sub New(ByVal objData As TLEModel.Data, ByVal dCustom As Date)
            Me.objData = objData
            objResultEpoch = objData.Propagate(objData.Epoch)
            ' Nothing for a CancellationToken gives the default token, which never signals
            ' cancellation.
            UpdateCustom(dCustom, Nothing)
        End Sub

        ''' <summary>
        ''' Updates only the position at the new time. The orbit line stays centred on the old
        ''' dCustom until UpdateOrbitLines is called again.
        ''' </summary>
        Public Sub UpdateCustom(ByVal dCustom As Date, ByVal ct As CancellationToken)
            Me.dCustom = dCustom
            objResultCustom = objData.Propagate(dCustom)
        End Sub

        ''' <summary>Samples the ground track from intPast orbits before to intFuture orbits after the analysis time.</summary>
        Public Sub UpdateOrbitLines(ByVal intPast As Integer, ByVal intFuture As Integer, ByVal ct As CancellationToken)
            ' With one orbit past and one future, i runs from -120 to 120, giving 241 samples.
            ' Sample i lies Period*i/120 minutes from dCustom; for a 1436-minute period that is
            ' about 11.97 minutes per step.
            Const STEPS As Integer = 120   'points per orbit
            ' A fresh list is built first, so a cancelled run leaves a partial line rather than
            ' the previous one.
            lstOrbit = New List(Of PointF)
            For i As Integer = -intPast * STEPS To intFuture * STEPS
                ' On cancellation the points sampled so far are kept.
                If ct.IsCancellationRequested Then Exit For
                Dim objPos As SatellitePosition = objData.Propagate(dCustom.AddMinutes(objData.Period * i / STEPS))
                ' Failed samples are skipped, so the line joins its neighbours straight across any
                ' gap. Points are stored as X = longitude, Y = latitude in radians, the same form
                ' ToPoint produces.
                If Not objPos.IsError Then lstOrbit.Add(New PointF(CSng(objPos.Longitude(Output.type.rad)), CSng(objPos.Latitude(Output.type.rad))))
            Next
        End Sub

        ''' <summary>
        ''' Returns Nothing when propagation at the analysis time failed. Otherwise it draws a red
        ''' cross-circle with a pen width of 2. Me is passed as the point's data so
        ''' plot_SelectedObjectChanged can match it back to the list item whose Tag is this object.
        ''' </summary>
        Public Function ToSatellitePoint() As ctrlBeamPlot.pPoint
            If objResultCustom.IsError Then Return Nothing
            Return New ctrlBeamPlot.pPoint(New Pen(Color.Red, 2), Global.ZendaDor.ctrlBeamPlot.pPoint.enumPoint.CrossCircle, ToPoint(objResultCustom), Me, Nothing)
        End Function

        Public Function ToOrbitLine(ByVal blnSelected As Boolean) As ctrlBeamPlot.pLine
            ' A line needs at least two points. The list is copied, so the plot's line is not
            ' changed when lstOrbit is later replaced.
            If lstOrbit.Count < 2 Then Return Nothing
            Return New ctrlBeamPlot.pLine(LinePen(blnSelected), New List(Of PointF)(lstOrbit), Me, Nothing)
        End Function

        ''' <summary>The view position (degrees) centred on the satellite's sub-satellite point.</summary>
        Public Function ToViewPosition() As PointF?
            ' Nullable so a failed propagation gives no position. It uses degrees, unlike ToPoint,
            ' which uses radians.
            If objResultCustom.IsError Then Return Nothing
            Return New PointF(CSng(objResultCustom.Longitude(Output.type.deg)), CSng(objResultCustom.Latitude(Output.type.deg)))
        End Function

        ''' <summary>
        ''' Shared so any SatellitePosition can be converted to the plot's (longitude, latitude)
        ''' radian point.
        ''' </summary>
        Friend Shared Function ToPoint(objPos As SatellitePosition) As PointF
            Return New PointF(CSng(objPos.Longitude(Output.type.rad)), CSng(objPos.Latitude(Output.type.rad)))
        End Function

        ''' <summary>
        ''' A selected set gets an orange-red line of width 2, any other set steel blue of width 1;
        ''' each call creates a new Pen.
        ''' </summary>
        Friend Shared Function LinePen(ByVal blnSelected As Boolean) As Pen
            If blnSelected Then Return New Pen(Color.OrangeRed, 2)
            Return New Pen(Color.SteelBlue, 1)
        End Function
    End Class

    ''' <summary>The track a satellite has drawn while the animation runs.</summary>
    Public Class ItemLineData
        ''' <summary>
        ''' Also passed as the line's data object, so a click on an animation track resolves to the
        ''' same TLEData as the set's list item.
        ''' </summary>
        Public objData As TLEData
        ''' <summary>
        ''' Grows by one point per AddPoint call and is only dropped when the whole ItemLineData is
        ''' discarded.
        ''' </summary>
        Private lstPoints As New List(Of PointF)

        Public Sub New(ByVal objData As TLEData)
            Me.objData = objData
        End Sub

        ''' <summary>
        ''' Stored as given, with no conversion; ToLine draws the point next to the orbit lines,
        ''' which are in radians.
        ''' </summary>
        Public Sub AddPoint(ByVal ptRad As PointF)
            lstPoints.Add(ptRad)
        End Sub

        ''' <summary>
        ''' Unlike ToOrbitLine, this has no minimum point count. The points are copied, so later
        ''' AddPoint calls do not alter a line already handed to the plot.
        ''' </summary>
        Public Function ToLine(ByVal blnSelected As Boolean) As ctrlBeamPlot.pLine
            Return New ctrlBeamPlot.pLine(TLEData.LinePen(blnSelected), New List(Of PointF)(lstPoints), objData, Nothing)
        End Function
    End Class

    ''' <summary>The element set as shown in the input property grid.</summary>
    Public Class InputData
        ''' <summary>
        ''' Read-only view over the model for a PropertyGrid. The Category and DisplayName
        ''' attributes from System.ComponentModel set each property's group and label.
        ''' </summary>
        Private objData As TLEModel.Data

        Public Sub New(ByVal objData As TLEModel.Data)
            Me.objData = objData
        End Sub

        <Category("Satellite"), DisplayName("Satellite Name")> Public ReadOnly Property SatelliteName As String
            Get
                Return objData.SatelliteName
            End Get
        End Property
        <Category("Satellite"), DisplayName("NORAD Number")> Public ReadOnly Property NoradNumber As String
            Get
                Return objData.NoradNumber
            End Get
        End Property
        ''' <summary>
        ''' Taken from the TLE's InternationalDesignator.
        ''' </summary>
        <Category("Satellite"), DisplayName("COSPAR Number")> Public ReadOnly Property CosparNumber As String
            Get
                Return objData.TLE.InternationalDesignator
            End Get
        End Property
        <Category("Elements"), DisplayName("Epoch (UTC)")> Public ReadOnly Property Epoch As Date
            Get
                Return objData.Epoch
            End Get
        End Property
        ''' <summary>
        ''' Element values pass through from the TLE unrounded; only Period below is rounded.
        ''' </summary>
        <Category("Elements"), DisplayName("Mean Motion (rev/day)")> Public ReadOnly Property MeanMotion As Double
            Get
                Return objData.TLE.MeanMotion
            End Get
        End Property
        <Category("Elements"), DisplayName("Eccentricity")> Public ReadOnly Property Eccentricity As Double
            Get
                Return objData.TLE.Eccentricity
            End Get
        End Property
        <Category("Elements"), DisplayName("Inclination (deg.)")> Public ReadOnly Property Inclination As Double
            Get
                Return objData.TLE.Inclination
            End Get
        End Property
        <Category("Elements"), DisplayName("RA of Asc. Node (deg.)")> Public ReadOnly Property RightAscension As Double
            Get
                Return objData.TLE.RightAscension
            End Get
        End Property
        <Category("Elements"), DisplayName("Arg. of Perigee (deg.)")> Public ReadOnly Property ArgumentOfPerigee As Double
            Get
                Return objData.TLE.ArgumentOfPerigee
            End Get
        End Property
        <Category("Elements"), DisplayName("Mean Anomaly (deg.)")> Public ReadOnly Property MeanAnomaly As Double
            Get
                Return objData.TLE.MeanAnomaly
            End Get
        End Property
        <Category("Elements"), DisplayName("BSTAR")> Public ReadOnly Property BStar As Double
            Get
                Return objData.TLE.BStar
            End Get
        End Property
        ''' <summary>
        ''' Rounded to 3 decimals, so the PERIOD report variable is rounded the same way.
        ''' </summary>
        <Category("Elements"), DisplayName("Period (min)")> Public ReadOnly Property Period As Double
            Get
                Return Math.Round(objData.Period, 3)
            End Get
        End Property
        <Category("TLE"), DisplayName("Line 0")> Public ReadOnly Property Line0 As String
            Get
                Return objData.TLE.Line0
            End Get
        End Property
        <Category("TLE"), DisplayName("Line 1")> Public ReadOnly Property Line1 As String
            Get
                Return objData.TLE.Line1
            End Get
        End Property
        <Category("TLE"), DisplayName("Line 2")> Public ReadOnly Property Line2 As String
            Get
                Return objData.TLE.Line2
            End Get
        End Property

        ''' <summary>
        ''' Maps fixed report variable names to text. Numbers use ToString in the current culture,
        ''' so decimal separators follow the user's settings. The keys are all distinct, so
        ''' Dictionary.Add never meets a duplicate.
        ''' </summary>
        Public Function ReportVariables() As Dictionary(Of String, String)
            Dim ds As New Dictionary(Of String, String)
            ds.Add("SAT_NAME", SatelliteName)
            ds.Add("NORAD", NoradNumber)
            ds.Add("COSPAR", CosparNumber)
            ' "F" is the culture's full date and long time pattern.
            ds.Add("EPOCH", Epoch.ToString("F"))
            ds.Add("MEAN_MOTION", MeanMotion.ToString)
            ds.Add("ECCENTRICITY", Eccentricity.ToString)
            ds.Add("INCLINATION", Inclination.ToString)
            ds.Add("RA_OF_ASC_NODE", RightAscension.ToString)
            ' Reported as pericenter, although the grid labels the same value argument of perigee.
            ds.Add("ARG_OF_PERICENTER", ArgumentOfPerigee.ToString)
            ds.Add("MEAN_ANOMALY", MeanAnomaly.ToString)
            ds.Add("BSTAR", BStar.ToString)
            ds.Add("PERIOD", Period.ToString)
            ds.Add("TLE_LINE0", Line0)
            ds.Add("TLE_LINE1", Line1)
            ds.Add("TLE_LINE2", Line2)
            Return ds
        End Function
    End Class

    ''' <summary>A propagation result as shown in the result property grids.</summary>
    Public Class ResultData
        ''' <summary>
        ''' Holds one propagation result and its date. The date is also used to compute the GSO
        ''' longitude and apogee/perigee from the model, independently of objResult.
        ''' </summary>
        Private objData As TLEModel.Data
        Private objResult As SatellitePosition
        Private dDate As Date

        Public Sub New(ByVal objData As TLEModel.Data, ByVal objResult As SatellitePosition, ByVal dDate As Date)
            Me.objData = objData
            Me.objResult = objResult
            Me.dDate = dDate
        End Sub

        <Category("Date"), DisplayName("Date (UTC)")> Public ReadOnly Property DateUTC As Date
            Get
                Return dDate
            End Get
        End Property
        <Category("Position"), DisplayName("Longitude (deg. E)")> Public ReadOnly Property Longitude As Double
            Get
                ' Position values are rounded for display (4 decimals for angles, 3 for altitude);
                ' state vector components are not.
                Return Math.Round(objResult.Longitude(Output.type.deg), 4)
            End Get
        End Property
        <Category("Position"), DisplayName("Latitude (deg. N)")> Public ReadOnly Property Latitude As Double
            Get
                Return Math.Round(objResult.Latitude(Output.type.deg), 4)
            End Get
        End Property
        <Category("Position"), DisplayName("Altitude (km)")> Public ReadOnly Property Altitude As Double
            Get
                Return Math.Round(objResult.Altitude, 3)
            End Get
        End Property
        ''' <summary>
        ''' r and v are the result's position and velocity vectors, shown in the TEME frame named by
        ''' the category.
        ''' </summary>
        <Category("State Vector (TEME)"), DisplayName("X (km)")> Public ReadOnly Property X As Double
            Get
                Return objResult.r.X
            End Get
        End Property
        <Category("State Vector (TEME)"), DisplayName("Y (km)")> Public ReadOnly Property Y As Double
            Get
                Return objResult.r.Y
            End Get
        End Property
        <Category("State Vector (TEME)"), DisplayName("Z (km)")> Public ReadOnly Property Z As Double
            Get
                Return objResult.r.Z
            End Get
        End Property
        <Category("State Vector (TEME)"), DisplayName("XDOT (km/s)")> Public ReadOnly Property XDOT As Double
            Get
                Return objResult.v.X
            End Get
        End Property
        <Category("State Vector (TEME)"), DisplayName("YDOT (km/s)")> Public ReadOnly Property YDOT As Double
            Get
                Return objResult.v.Y
            End Get
        End Property
        <Category("State Vector (TEME)"), DisplayName("ZDOT (km/s)")> Public ReadOnly Property ZDOT As Double
            Get
                Return objResult.v.Z
            End Get
        End Property
        ''' <summary>
        ''' A String, so a non-geostationary orbit can show "-"; otherwise it gives the nominal
        ''' position at dDate rounded to 3 decimals.
        ''' </summary>
        <Category("Orbit"), DisplayName("GSO Longitude (calculated deg. E)")> Public ReadOnly Property LongitudeCalculated As String
            Get
                If Not objData.IsGeoStationary Then Return "-"
                Return Math.Round(objData.GetNominalPosition(dDate), 3).ToString
            End Get
        End Property
        <Category("Orbit"), DisplayName("Apogee (calculated km)")> Public ReadOnly Property ApogeeCalculated As Double
            Get
                ' Item1 of GetApogeePerigee is used as the apogee and Item2 as the perigee. Each
                ' property calls the method separately.
                Return Math.Round(objData.GetApogeePerigee(dDate).Item1, 3)
            End Get
        End Property
        <Category("Orbit"), DisplayName("Perigee (calculated km)")> Public ReadOnly Property PerigeeCalculated As Double
            Get
                Return Math.Round(objData.GetApogeePerigee(dDate).Item2, 3)
            End Get
        End Property

        ''' <summary>
        ''' The suffix is appended to every key so several results can share one report dictionary;
        ''' with suffix "_1" the keys become DATE_1, LONGITUDE_1 and so on.
        ''' </summary>
        Public Function ReportVariables(ByVal strSuffix As String) As Dictionary(Of String, String)
            Dim ds As New Dictionary(Of String, String)
            ds.Add("DATE" & strSuffix, DateUTC.ToString("F"))
            ' A failed result reports only its date and error text, and none of the position keys.
            If objResult.IsError Then
                ds.Add("ERROR" & strSuffix, objResult.ErrorString)
                Return ds
            End If
            ds.Add("LONGITUDE" & strSuffix, Longitude.ToString)
            ds.Add("LATITUDE" & strSuffix, Latitude.ToString)
            ds.Add("ALTITUDE" & strSuffix, Altitude.ToString)
            ds.Add("X" & strSuffix, X.ToString)
            ds.Add("Y" & strSuffix, Y.ToString)
            ds.Add("Z" & strSuffix, Z.ToString)
            ds.Add("XDOT" & strSuffix, XDOT.ToString)
            ds.Add("YDOT" & strSuffix, YDOT.ToString)
            ds.Add("ZDOT" & strSuffix, ZDOT.ToString)
            ' Already a string, so "-" is reported as it stands for non-geostationary orbits.
            ds.Add("LONGITUDE_CALCULATED" & strSuffix, LongitudeCalculated)
            ds.Add("APOGEE" & strSuffix, ApogeeCalculated.ToString)
            ds.Add("PERIGEE" & strSuffix, PerigeeCalculated.ToString)
            Return ds
        End Function
    End Class

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Builds the list item (cells in the list's column order) for an element set, with its
    ''' results at epoch and at the analysis time. Returns Nothing when the model cannot be set up.
    ''' </summary>
    Private Function CreateLVItemFromTLE(ByVal lv As ListView, ByVal objTLE As TLEModel.TLE) As ListViewItem
        ' Builds the set's model, its results at epoch and at curTimeUTC, and its orbit line using
        ' the current orbit counts. Any exception shows a message naming the set and returns
        ' Nothing, and AddTLEItems skips that set.
        Dim objData As TLEData
        Try
            objData = New TLEData(New TLEModel.Data(objTLE), curTimeUTC)
            ' A Nothing token never cancels, so the full orbit line is sampled here.
            objData.UpdateOrbitLines(CInt(numOrbitsPast.Value), CInt(numOrbitsFuture.Value), Nothing)
        Catch ex As Exception
            Main.MessageBox(Me, "frmAnalysis_TLE.CreateLVItemFromTLE.Error", "Invalid TLE Data", frmMessage.enumMessage.typError, "The TLE data for '" & objTLE.Name & "' could not be used: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return Nothing
        End Try

        ' Column 0 holds only the icon. The Tag holds the TLEData that SelectedTLEData, plot
        ' selection and chart selection all find by reference.
        Dim lvItem As New ListViewItem("")
        lvItem.ImageKey = "DOCUMENT_TLE"
        lvItem.Tag = objData
        ' Starts at 1 because column 0 is the item text. Columns are matched by Name, and any
        ' unknown name gets an empty cell so the sub-items stay aligned with the columns.
        For i As Integer = 1 To lv.Columns.Count - 1
            Select Case lv.Columns(i).Name
                Case "sat_name" : lvItem.SubItems.Add(objData.objData.SatelliteName)
                ' The nominal longitude at the set's epoch, rounded to 2 decimals, or "-" when the
                ' orbit is not geostationary.
                Case "long_nom" : lvItem.SubItems.Add(If(objData.objData.IsGeoStationary, Math.Round(objData.objData.GetNominalPosition(objData.objData.Epoch), 2).ToString, "-"))
                Case "norad" : lvItem.SubItems.Add(objData.objData.NoradNumber)
                Case "cospar" : lvItem.SubItems.Add(objTLE.InternationalDesignator)
                Case "epoch" : lvItem.SubItems.Add(objData.objData.Epoch.ToString("yyyy-MM-dd HH:mm:ss"))
                Case Else : lvItem.SubItems.Add("")
            End Select
        Next
        Return lvItem
    End Function

    ''' <summary>Reads name-line/line-1/line-2 sets from text; a set without a name line takes its catalogue number as name.</summary>
    Private Function ReadTLEText(ByVal strText As String) As List(Of TLEModel.TLE)
        ' The CRLF separator comes first, so a Windows line ending is one break. Every line is
        ' trimmed, and blank or whitespace-only lines are dropped, so blank lines between sets do
        ' not matter.
        Dim lstLines As New List(Of String)
        For Each strLine As String In strText.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
            If strLine.Trim <> "" Then lstLines.Add(strLine.Trim)
        Next
        Dim lst As New List(Of TLEModel.TLE)
        Dim i As Integer = 0
        While i < lstLines.Count
            If lstLines(i).StartsWith("1 ") AndAlso i + 1 < lstLines.Count AndAlso lstLines(i + 1).StartsWith("2 ") Then
                lst.Add(New TLEModel.TLE("", lstLines(i), lstLines(i + 1)))
                i += 2
            Else
                ' Fewer than three lines left in the three-line case means the text is cut short.
                ' The TLE constructor also runs inside this method, so its FormatExceptions reach
                ' AddTLEText the same way.
                If i + 2 >= lstLines.Count Then Throw New FormatException("The text ends with an incomplete element set: '" & lstLines(i) & "'.")
                lst.Add(New TLEModel.TLE(lstLines(i), lstLines(i + 1), lstLines(i + 2)))
                i += 3
            End If
        End While
        Return lst
    End Function

    ''' <summary>Adds the sets from a text; a malformed set refuses the whole text with its message.</summary>
    Private Sub AddTLEText(ByVal strText As String, ByVal strSource As String)
        ' Only FormatException is caught; other exceptions leave this method. One malformed set
        ' therefore rejects the whole text, and nothing is added.
        Dim lstTLE As List(Of TLEModel.TLE)
        Try
            lstTLE = ReadTLEText(strText)
        Catch ex As FormatException
            Main.MessageBox(Me, "frmAnalysis_TLE.AddTLE.Invalid", "Invalid TLE Data", frmMessage.enumMessage.typError, "The TLE data in " & strSource & " is not valid: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return
        End Try
        ' Text that is empty or only blank lines yields no sets.
        If lstTLE.Count = 0 Then
            Main.MessageBox(Me, "frmAnalysis_TLE.AddTLE.None", "No TLE Data Found", frmMessage.enumMessage.typExclamation, "No TLE data was found in " & strSource & ".", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return
        End If
        AddTLEItems(lstTLE)
    End Sub

    Private Sub AddTLEItems(ByVal lstTLE As List(Of TLEModel.TLE))
        ' The wait cursor covers building the items, which includes propagation and orbit-line
        ' sampling for each set.
        Cursor = Cursors.WaitCursor
        Dim lstItems As New List(Of ListViewItem)
        For Each objTLE As TLEModel.TLE In lstTLE
            Dim lvItem As ListViewItem = CreateLVItemFromTLE(lv, objTLE)
            If lvItem IsNot Nothing Then lstItems.Add(lvItem)
        Next
        ' Reset before the early return, so the cursor is restored even when every set was
        ' rejected (each already showed its own message).
        Cursor = Cursors.Default
        If lstItems.Count = 0 Then Return
        ' All new items go in as one AddRange inside BeginUpdate/EndUpdate, so the list repaints
        ' once.
        lv.BeginUpdate()
        lv.Items.AddRange(lstItems.ToArray)
        lv.EndUpdate()
        ' Only the first new item ends up selected. Changing the selection raises
        ' lv_SelectedIndexChanged, and the chart and plot are redrawn after the list holds the new
        ' items.
        lv.SelectedItems.Clear()
        lstItems(0).Selected = True
        lstItems(0).EnsureVisible()
        DrawChart()
        DrawBeamPlot(False)
        UpdateButtons()
    End Sub

    Private Sub AddData_SpaceTrack(ByVal strName As String, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        Dim objSearch As New SQL.Search
        objSearch.Output.Add(New SQL.Search.SQLExpression("TLE_LINE0", "[tle_latest].[TLE_LINE0]", SQL.Search.typExpression.typString))
        objSearch.Output.Add(New SQL.Search.SQLExpression("TLE_LINE1", "[tle_latest].[TLE_LINE1]", SQL.Search.typExpression.typString))
        objSearch.Output.Add(New SQL.Search.SQLExpression("TLE_LINE2", "[tle_latest].[TLE_LINE2]", SQL.Search.typExpression.typString))
        objSearch.Criteria = objCriteria
        Try
            ' The SQL is built against the schema registered under the data source's SCHEMAKEY.
            ' Any failure of the query or of adding the items is shown as one message naming
            ' strName.
            Dim dt As DataTable = Database.AccessDatabase.PerformQuery(objSearch.ToSQL(SCHEMAS(objDataSource.SCHEMAKEY)), objDataSource.Data.ToArray)
            AddTLERows(dt.Rows.Cast(Of DataRow), strName)
        Catch ex As Exception
            Main.MessageBox(Me, "frmAnalysis_TLE.AddData_SpaceTrack.Error", "Error Retrieving TLE Data", frmMessage.enumMessage.typError, "The TLE data for '" & strName & "' could not be retrieved: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End Try
    End Sub

    ''' <summary>The UCS rows give NORAD numbers; their latest element sets come from the Space-Track database.</summary>
    Private Sub AddData_UCS(ByVal strName As String, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        ' Takes NORAD numbers from the UCS query, then reads all of tle_latest and keeps the sets
        ' whose catalogue ID matches.
        Dim objSearch As New SQL.Search
        objSearch.Output.Add(New SQL.Search.SQLExpression("NORAD", "[data].[norad]", SQL.Search.typExpression.typString))
        objSearch.Criteria = objCriteria
        Try
            Dim dtUCS As DataTable = Database.AccessDatabase.PerformQuery(objSearch.ToSQL(SCHEMAS(objDataSource.SCHEMAKEY)), objDataSource.Data.ToArray)
            ' Column 0 is NORAD_CAT_ID, so the element lines sit at indexes 1 to 3 of these rows.
            Dim dtTLE As DataTable = Main.DB_SPACETRACK.ToAccessDatabase.PerformQuery("SELECT NORAD_CAT_ID, TLE_LINE0, TLE_LINE1, TLE_LINE2 FROM tle_latest")
            Dim dict As New Dictionary(Of Integer, DataRow)
            For Each row As DataRow In dtTLE.Rows
                ' Null IDs are skipped, and when an ID repeats only its first row is kept, which
                ' keeps Add from throwing on a duplicate key.
                If Not IsDBNull(row(0)) AndAlso Not dict.ContainsKey(CInt(row(0))) Then dict.Add(CInt(row(0)), row)
            Next
            Dim lstRows As New List(Of DataRow)
            For Each row As DataRow In dtUCS.Rows
                Dim intNorad As Integer
                ' UCS numbers are text: they are trimmed and parsed, and rows that do not parse or
                ' have no matching set are dropped. A number listed twice in UCS yields the same
                ' set twice.
                If Not IsDBNull(row(0)) AndAlso Integer.TryParse(CStr(row(0)).Trim, intNorad) AndAlso dict.ContainsKey(intNorad) Then lstRows.Add(dict(intNorad))
            Next
            AddTLERows(lstRows.Select(Function(r) New Object() {r(1), r(2), r(3)}), strName)
        Catch ex As Exception
            Main.MessageBox(Me, "frmAnalysis_TLE.AddData_UCS.Error", "Error Retrieving TLE Data", frmMessage.enumMessage.typError, "The TLE data for '" & strName & "' could not be retrieved: " & ex.Message, frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End Try
    End Sub

    Private Overloads Sub AddTLERows(ByVal rows As IEnumerable(Of DataRow), ByVal strName As String)
        AddTLERows(rows.Select(Function(r) New Object() {r(0), r(1), r(2)}), strName)
    End Sub

    ''' <summary>
    ''' Collects the valid sets and counts the invalid ones. Only a FormatException from the TLE
    ''' constructor is tolerated per row; any other exception leaves this method, and both callers
    ''' catch it.
    ''' </summary>
    Private Overloads Sub AddTLERows(ByVal rows As IEnumerable(Of Object()), ByVal strName As String)
        Dim lstTLE As New List(Of TLEModel.TLE)
        Dim lstErrors As New List(Of String)
        For Each row As Object() In rows
            If IsDBNull(row(1)) OrElse IsDBNull(row(2)) Then Continue For
            Try
                lstTLE.Add(New TLEModel.TLE(If(IsDBNull(row(0)), "", CStr(row(0))), CStr(row(1)), CStr(row(2))))
            Catch ex As FormatException
                lstErrors.Add(ex.Message)
            End Try
        Next
        If lstErrors.Count > 0 Then
            ' Only the first error text is shown, with the count. When every row fails, this
            ' warning and the "none found" message below both appear.
            Main.MessageBox(Me, "frmAnalysis_TLE.AddData.Invalid", "Invalid TLE Data", frmMessage.enumMessage.typExclamation, lstErrors.Count & " element set(s) of '" & strName & "' were not valid and were left out: " & lstErrors(0), frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End If
        If lstTLE.Count = 0 Then
            Main.MessageBox(Me, "frmAnalysis_TLE.AddData.None", "No TLE Data Found", frmMessage.enumMessage.typExclamation, "No TLE data was found for '" & strName & "'.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
        Else
            AddTLEItems(lstTLE)
        End If
    End Sub

    ''' <summary>
    ''' Validation handler for a frmInputText. Setting e.strError rejects the input.
    ''' Integer.TryParse accepts surrounding spaces, so " 42" passes, while "0" and "123456" fail
    ''' the 1–99999 range.
    ''' </summary>
    Private Sub frmInput_ValidateData(ByVal sender As Object, ByVal e As frmInputText.ValidateEventArgs)
        ' Any other sender leaves e untouched, so its input is accepted.
        If TypeOf sender Is frmInputText Then
            Dim intNorad As Integer
            If Not Integer.TryParse(CType(sender, frmInputText).Data, intNorad) OrElse intNorad < 1 OrElse intNorad > 99999 Then
                e.strError = "Please specify a NORAD number between 1 and 99999."
            End If
        End If
    End Sub

    ''' <summary>
    ''' The NORAD and date checks are independent, so both errors can be reported at once. Equal
    ''' start and end dates pass.
    ''' </summary>
    Private Sub frmNORAD_ValidateData(ByVal sender As Object, ByVal e As frmNORADDateRange.ValidateEventArgs)
        Dim frm As frmNORADDateRange = CType(sender, frmNORADDateRange)
        Dim intNorad As Integer
        If Not Integer.TryParse(frm.Norad, intNorad) OrElse intNorad < 1 OrElse intNorad > 99999 Then e.strErrorNorad = "Please specify a NORAD number between 1 and 99999."
        If frm.DateTo < frm.DateFrom Then e.strErrorDate = "Please specify an end date after the start date."
    End Sub

    ''' <summary>
    ''' Selects the list item whose Tag is the clicked plot object's TLEData. Orbit lines, satellite
    ''' points and animation tracks all carry a TLEData, so any of them works.
    ''' </summary>
    Private Sub plot_SelectedObjectChanged(ByVal sender As Object, ByVal e As ctrlBeamPlot.pObjectEventArgs)
        If e.obj Is Nothing OrElse TypeOf e.obj.Data IsNot TLEData Then Return
        For Each lvItem As ListViewItem In lv.Items
            If lvItem.Tag Is e.obj.Data Then
                ' Returning when the item is already the only selection avoids clearing and
                ' reselecting it. That would raise lv_SelectedIndexChanged again and redraw for
                ' nothing.
                If lv.SelectedItems.Count = 1 AndAlso lvItem.Selected Then Return
                lv.SelectedItems.Clear()
                lvItem.Selected = True
                lvItem.EnsureVisible()
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the TLEData of the selected items in list order; it is empty when nothing is
    ''' selected.
    ''' </summary>
    Private Function SelectedTLEData() As List(Of TLEData)
        Dim lst As New List(Of TLEData)
        For Each lvItem As ListViewItem In lv.SelectedItems
            If TypeOf lvItem.Tag Is TLEData Then lst.Add(CType(lvItem.Tag, TLEData))
        Next
        Return lst
    End Function

    ''' <summary>
    ''' blnUpdate is lowered while the pickers are set so dt_ValueChanged ignores the change.
    ''' Otherwise it would rebuild curTimeUTC and redraw once per picker. The results are then
    ''' recomputed once, before the grids and plot are drawn, so both show the new time.
    ''' </summary>
    Private Sub SetTime(ByVal dUTC As Date)
        curTimeUTC = dUTC
        blnUpdate = False
        dtDate.Value = curTimeUTC
        dtTime.Value = curTimeUTC
        blnUpdate = True
        UpdateCustomResultData()
        DrawInputResultData()
        DrawBeamPlot(False)
    End Sub

    ''' <summary>
    ''' An empty file name means no report was produced, so nothing is opened.
    ''' </summary>
    Private Sub GenerateReport(ByVal strTemplate As String)
        Dim locFNm As String = ConstructReport(Me, strTemplate, ConstructLocalVariables(), , Nothing)
        If locFNm <> "" Then OpenLink(Me, locFNm)
    End Sub

    ''' <summary>
    ''' The Using block closes the file before OpenLink hands it on, so the opening program sees
    ''' complete contents. Write errors are not caught here.
    ''' </summary>
    Private Sub ExportToFile(ByVal strExtension As String, ByVal strDelimiter As String)
        Dim objFile As IO.FileInfo = FileOperations.FileOperations.ConstructOutputFileName("TLE Analysis", strExtension, True, Nothing)
        Using objStreamWriter As New IO.StreamWriter(objFile.FullName)
            objStreamWriter.Write(ExportData(strDelimiter))
        End Using
        Main.OpenLink(Me, objFile.FullName)
    End Sub

    ''' <summary>
    ''' Orbital-position analysis: for each selected geosynchronous satellite, the element sets of
    ''' the date range are imported from Space-Track and charted, and the longest time its nominal
    ''' position stayed within the arc (relative to the selected set's position) is compared with
    ''' the period asked for.
    ''' </summary>
    Private Sub PerformOrbPosAnalysis()
        ' Runs only with a selection; cancelling the dialog or giving no arc ends it without
        ' results.
        Dim lstSelected As List(Of TLEData) = SelectedTLEData()
        If lstSelected.Count = 0 Then
            Main.MessageBox(Me, "frmAnalysis_TLE.OrbPosAnalysis.None", "Orbital Position Analysis", frmMessage.enumMessage.typExclamation, "Please select the satellites to analyse.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return
        End If
        Using frm As New frmTLEOrbPosAnalysis
            frm.Initialize()
            If frm.ShowDialog(Me) <> DialogResult.OK OrElse frm.OrbArc Is Nothing Then Return
            Dim lstResults As New List(Of String)
            Dim lstNew As New List(Of TLEModel.TLE)
            Cursor = Cursors.WaitCursor
            Try
                For Each objSel As TLEData In lstSelected
                    ' Non-geostationary sets are reported and skipped; they have no nominal
                    ' longitude to compare.
                    If Not objSel.objData.IsGeoStationary Then
                        lstResults.Add(objSel.objData.SatelliteName & ": not a geosynchronous orbit.")
                        Continue For
                    End If
                    ' The reference longitude is the selected set's nominal position at its own
                    ' epoch; every later offset is measured from it.
                    Dim dblRef As Double = objSel.objData.GetNominalPosition(objSel.objData.Epoch)
                    ' .Result waits for the retrieval, and a failure arrives wrapped in an
                    ' AggregateException, so the handler below uses GetBaseException. The token
                    ' comes from a new source held nowhere else, so it never cancels.
                    Dim lstTLE As List(Of TLEModel.TLE) = Main.DB_SPACETRACK.RetrieveTLE(objSel.objData.NoradNumber, frm.DateRange.Item1, frm.DateRange.Item2, New CancellationTokenSource().Token).Result
                    lstNew.AddRange(lstTLE)
                    Dim dStart As Date? = Nothing, dblBest As Double = 0
                    For Each objTLE As TLEModel.TLE In lstTLE.OrderBy(Function(t) t.Epoch)
                        Dim objData As New TLEModel.Data(objTLE)
                        ' Sets are walked in epoch order. Each offset is normalised by
                        ' CoordSystem.Frames.Normalise with 180 before it is compared with the arc
                        ' bounds; for example, a reference of 10 and a nominal of 12 give an
                        ' offset of 2.
                        Dim dblOffset As Double = CoordSystem.Frames.Normalise(objData.GetNominalPosition(objData.Epoch) - dblRef, 180)
                        ' A run of consecutive in-arc sets starts at the first one's epoch, and
                        ' dblBest keeps the longest span. For epochs on days 0, 1 and 3 in the
                        ' arc, day 4 out and day 5 in, the best is 3 days. A lone in-arc set
                        ' counts 0 days.
                        If objData.IsGeoStationary AndAlso dblOffset >= frm.OrbArc.Item1 AndAlso dblOffset <= frm.OrbArc.Item2 Then
                            If Not dStart.HasValue Then dStart = objData.Epoch
                            dblBest = Math.Max(dblBest, (objData.Epoch - dStart.Value).TotalDays)
                        Else
                            ' Any set outside the arc, or not geostationary, ends the current run.
                            dStart = Nothing
                        End If
                    Next
                    ' The satellite meets the requirement when the longest run is at least
                    ' frm.Period days.
                    lstResults.Add(objSel.objData.SatelliteName & " (" & objSel.objData.NoradNumber & "), " & lstTLE.Count & " element set(s): within " & frm.OrbArc.Item1 & " to " & frm.OrbArc.Item2 & " deg. of " & Math.Round(dblRef, 2) & " deg. E for up to " & Math.Round(dblBest, 1) & " day(s) continuously; " & If(dblBest >= frm.Period, "meets", "does not meet") & " the period of " & frm.Period & " day(s).")
                Next
            Catch ex As Exception
                Dim strMessage As String = If(TypeOf ex.GetBaseException Is ErrorHandling.HandledError, CType(ex.GetBaseException, ErrorHandling.HandledError).strMessage, ex.GetBaseException.Message)
                lstResults.Add("The analysis stopped: " & strMessage)
            Finally
                Cursor = Cursors.Default
            End Try
            ' Every set retrieved before a stop is added to the list, even if the list already
            ' holds it.
            If lstNew.Count > 0 Then AddTLEItems(lstNew)
            Main.MessageBox(Me, "frmAnalysis_TLE.OrbPosAnalysis.Result", "Orbital Position Analysis", frmMessage.enumMessage.typInformation, String.Join(vbCrLf, lstResults), frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End Using
    End Sub

#End Region

#Region "Form Handlers"

    ''' <summary>
    ''' Sets the start, pause and stop buttons to their idle state.
    ''' </summary>
    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        UpdateTimerButtons()
    End Sub

    Private Sub frm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' blnClose makes any tick still queued return at once. Every token source in dictCT is
        ' cancelled so running work stops with the form.
        blnClose = True
        timer.Stop()
        For Each ct As KeyValuePair(Of String, CancellationTokenSource) In dictCT
            ct.Value.Cancel()
        Next
    End Sub

    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                ' Escape cancels every source in dictCT.
                For Each ct As KeyValuePair(Of String, CancellationTokenSource) In dictCT
                    ct.Value.Cancel()
                Next
            Case Keys.Delete
                ' Delete goes through the toolbar's remove handler, but only when the list has
                ' focus and removal is allowed.
                If lv.Focused AndAlso toolRemove.Enabled Then toolRemove_Click(toolRemove, EventArgs.Empty)
        End Select
    End Sub

    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click
        UpdateLicence()
    End Sub

#End Region

#Region "Animation and Display Handlers"

    ''' <summary>
    ''' Resuming from a pause keeps the tracks drawn so far; a fresh start clears them. The interval
    ''' is read from the trackbar on each start.
    ''' </summary>
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        If Not blnPaused Then lstLineData.Clear()
        blnPaused = False
        timer.Interval = trackRefreshRate.Value
        timer.Start()
        UpdateTimerButtons()
    End Sub

    Private Sub btnPause_Click(sender As Object, e As EventArgs) Handles btnPause.Click
        ' A pause keeps both the tracks and the analysis time, so Start continues from here.
        blnPaused = True
        timer.Stop()
        UpdateTimerButtons()
    End Sub

    Private Sub btnStop_Click(sender As Object, e As EventArgs) Handles btnStop.Click
        ' Stop discards the tracks and the paused state but not the analysis time; the results are
        ' recomputed and redrawn at the time reached.
        timer.Stop()
        blnPaused = False
        lstLineData.Clear()
        UpdateCustomResultData()
        DrawBeamPlot(False)
        UpdateTimerButtons()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        ' Ignores a tick that arrives after closing has begun.
        If blnClose Then Return
        ' Each tick advances the analysis time by the step in seconds. A 60 s step every 100 ms
        ' runs 600 times faster than real time.
        curTimeUTC = curTimeUTC.AddSeconds(trackStepSize.Value)
        ' Pickers are set with blnUpdate lowered so dt_ValueChanged does not recompute the time a
        ' second time.
        blnUpdate = False
        dtDate.Value = curTimeUTC
        dtTime.Value = curTimeUTC
        blnUpdate = True
        UpdateCustomResultData(True)
        DrawBeamPlot(True)
        DrawInputResultData()
    End Sub

    Private Sub chkPlotLine_CheckedChanged(sender As Object, e As EventArgs) Handles chkPlotLine.CheckedChanged
        ' blnUpdate is False during programmatic changes. Orbit lines are only sampled when the
        ' option is switched on; switching it off only redraws.
        If Not blnUpdate Then Return
        If chkPlotLine.Checked Then UpdateOrbitLineData()
        DrawBeamPlot(False)
    End Sub

    Private Sub chkRecentre_CheckedChanged(sender As Object, e As EventArgs) Handles chkRecentre.CheckedChanged
        If blnUpdate Then DrawBeamPlot(False)
    End Sub

    ''' <summary>
    ''' Both orbit-count controls share this handler; any change resamples all orbit lines before
    ''' redrawing.
    ''' </summary>
    Private Sub numOrbits_ValueChanged(sender As Object, e As EventArgs) Handles numOrbitsPast.ValueChanged, numOrbitsFuture.ValueChanged
        If Not blnUpdate Then Return
        UpdateOrbitLineData()
        DrawBeamPlot(False)
    End Sub

    Private Sub dt_ValueChanged(sender As Object, e As EventArgs) Handles dtDate.ValueChanged, dtTime.ValueChanged
        If Not blnUpdate Then Return
        ' Combines the date part of one picker with the time of day of the other and marks the
        ' result UTC. For example, the date's midnight ticks plus 13:45:00 give 13:45 UTC on that
        ' day.
        curTimeUTC = New Date(dtDate.Value.Date.Ticks + dtTime.Value.TimeOfDay.Ticks, DateTimeKind.Utc)
        UpdateCustomResultData()
        DrawInputResultData()
        DrawBeamPlot(False)
    End Sub

    Private Sub trackRefreshRate_ValueChanged(sender As Object, e As EventArgs) Handles trackRefreshRate.ValueChanged
        ' Applied at once, so a running animation changes speed without restarting. The trackbar
        ' value is in milliseconds.
        timer.Interval = trackRefreshRate.Value
        lblRefreshRate.Text = "Refresh Rate (" & trackRefreshRate.Value & " ms)"
    End Sub

    Private Sub trackStepSize_ValueChanged(sender As Object, e As EventArgs) Handles trackStepSize.ValueChanged
        lblStepSize.Text = "Step Size (" & trackStepSize.Value & " s)"
    End Sub

    Private Sub lv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv.SelectedIndexChanged
        DrawInputResultData()
        ' Passes whether the animation is running, so a selection made mid-animation draws the
        ' same way as a tick does.
        DrawBeamPlot(timer.Enabled)
        UpdateButtons()
    End Sub

#End Region

#Region "Toolbar Handlers"

    Private Sub toolAdd_ButtonClick(sender As Object, e As EventArgs) Handles toolAdd.ButtonClick
        ' The main button does the same as adding from a text file.
        mnuAddTXT_Click(mnuAddTXT, e)
    End Sub

    Private Sub toolAdd_DropDownOpening(sender As Object, e As EventArgs) Handles toolAdd.DropDownOpening
        ' Checked each time the menu opens, so the item reflects the clipboard at that moment.
        mnuAddClipboard.Enabled = Clipboard.ContainsText
    End Sub

    Private Sub mnuAddTXT_Click(sender As Object, e As EventArgs) Handles mnuAddTXT.Click
        Dim strFile As String = ""
        If OpenFileDialog(strFile, Nothing, "Add TLE Data", "TLE Text File (*.txt;*.tle)|*.txt;*.tle|All Files (*.*)|*.*") Then
            ' OpenFileDialog fills strFile and returns True on success. File read errors are not
            ' caught here. The quoted file name becomes the source in AddTLEText's messages.
            AddTLEText(IO.File.ReadAllText(strFile), "'" & IO.Path.GetFileName(strFile) & "'")
        End If
    End Sub

    Private Sub mnuAddClipboard_Click(sender As Object, e As EventArgs) Handles mnuAddClipboard.Click
        ' Checked again because the clipboard may have changed since the menu opened.
        If Clipboard.ContainsText Then AddTLEText(Clipboard.GetText, "the clipboard")
    End Sub

    Private Sub toolImportTLE_ButtonClick(sender As Object, e As EventArgs) Handles toolImportTLE.ButtonClick, mnuImportTLELatest.Click
        ImportLatestTLE()
    End Sub

    Private Sub mnuImportTLEDateRange_Click(sender As Object, e As EventArgs) Handles mnuImportTLEDateRange.Click
        Dim lstSelected As List(Of TLEData) = SelectedTLEData()
        Using frm As New frmNORADDateRange
            AddHandler frm.ValidateData, AddressOf frmNORAD_ValidateData
            ' Defaults to the first selected set's NORAD number and the 30 days up to the analysis
            ' time. Without a selection, "00000" parses to 0 and fails frmNORAD_ValidateData, so a
            ' number must be entered.
            frm.Initialize("Space-Track TLE Retrieval", If(lstSelected.Count > 0, lstSelected(0).objData.NoradNumber, "00000"), curTimeUTC.AddDays(-30), curTimeUTC)
            Dim blnOK As Boolean = frm.ShowDialog(Me) = DialogResult.OK
            ' Detached once the dialog closes, so the validation handler is not left attached to
            ' the dialog.
            RemoveHandler frm.ValidateData, AddressOf frmNORAD_ValidateData
            If Not blnOK Then Return
            Try
                Cursor = Cursors.WaitCursor
                Dim lstTLE As List(Of TLEModel.TLE) = Main.DB_SPACETRACK.RetrieveTLE(frm.Norad, frm.DateFrom, frm.DateTo, New CancellationTokenSource().Token).Result
                ' The cursor is reset on both the success and the error path.
                Cursor = Cursors.Default
                If lstTLE.Count = 0 Then
                    Main.MessageBox(Me, "frmAnalysis_TLE.ImportTLEDateRange.None", "No TLE Data Found", frmMessage.enumMessage.typExclamation, "No TLE data was found for NORAD Number: '" & frm.Norad & "' in the date range.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
                Else
                    AddTLEItems(lstTLE)
                End If
            Catch ex As Exception
                Cursor = Cursors.Default
                Dim strMessage As String = If(TypeOf ex.GetBaseException Is ErrorHandling.HandledError, CType(ex.GetBaseException, ErrorHandling.HandledError).strMessage, ex.GetBaseException.Message)
                Main.MessageBox(Me, "frmAnalysis_TLE.ImportTLEDateRange.Error", "Error Retrieving TLE Data", frmMessage.enumMessage.typError, strMessage, frmMessage.enumButton.Button1, "OK", "", "", "", False)
            End Try
        End Using
    End Sub

    Private Sub toolRemove_Click(sender As Object, e As EventArgs) Handles toolRemove.Click
        lv.BeginUpdate()
        ' Copied to a list first, because removing items changes lv.SelectedItems while it is
        ' being enumerated. Each removed set's animation track goes too.
        For Each lvItem As ListViewItem In lv.SelectedItems.Cast(Of ListViewItem).ToList
            If TypeOf lvItem.Tag Is TLEData Then lstLineData.Remove(FindLineData(CType(lvItem.Tag, TLEData)))
            lv.Items.Remove(lvItem)
        Next
        lv.EndUpdate()
        DrawChart()
        DrawBeamPlot(False)
        DrawInputResultData()
        UpdateButtons()
    End Sub

    Private Sub toolRemoveAll_Click(sender As Object, e As EventArgs) Handles toolRemoveAll.Click
        ' Clears the list and every animation track, then redraws everything empty.
        lv.Items.Clear()
        lstLineData.Clear()
        DrawChart()
        DrawBeamPlot(False)
        DrawInputResultData()
        UpdateButtons()
    End Sub

    Private Sub toolSetTime_ButtonClick(sender As Object, e As EventArgs) Handles toolSetTime.ButtonClick, mnuSetTimeNow.Click
        SetTime(Now.ToUniversalTime)
    End Sub

    Private Sub mnuSetTimeEpoch_Click(sender As Object, e As EventArgs) Handles mnuSetTimeEpoch.Click
        Dim lst As List(Of TLEData) = SelectedTLEData()
        ' Acts only when exactly one set is selected, since the time can take only one epoch.
        If lst.Count = 1 Then SetTime(lst(0).objData.Epoch)
    End Sub

    Private Sub mnuReportDefault_Click(sender As Object, e As EventArgs) Handles toolReport.ButtonClick, mnuReportDefault.Click
        ' The default template is "TLE Analysis.rtf" in the user folder; a missing file gives a
        ' message instead of a report.
        Dim fileTemplate As New IO.FileInfo(IO.Path.Combine(Main.PATH_USER.FullName, "TLE Analysis.rtf"))
        If fileTemplate.Exists Then
            GenerateReport(fileTemplate.FullName)
        Else
            Main.MessageBox(Me, "frmAnalysis_TLE.ReportDefault.PathNotFound", "Default Report Not Found", frmMessage.enumMessage.typExclamation, "The default report for a TLE Analysis was not found: '" & fileTemplate.FullName & "'.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
        End If
    End Sub

    Private Sub mnuReportCustom_Click(sender As Object, e As EventArgs) Handles mnuReportCustom.Click
        Dim strFile As String = ""
        If OpenFileDialog(strFile, Nothing, "TLE Analysis Template", "Rich Text File (*.rtf)|*.rtf") Then GenerateReport(strFile)
    End Sub

    Private Sub toolExportText_Click(sender As Object, e As EventArgs) Handles toolExport.ButtonClick, toolExportText.Click
        ' Tab-delimited text.
        ExportToFile("txt", vbTab)
    End Sub

    Private Sub toolExportCSV_Click(sender As Object, e As EventArgs) Handles toolExportCSV.Click
        ' Uses the culture's list separator, which is ";" in cultures that write the decimal
        ' separator as a comma.
        ExportToFile("csv", Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)
    End Sub

    Private Sub toolOrbPosAnalysis_Click(sender As Object, e As EventArgs) Handles toolOrbPosAnalysis.Click
        PerformOrbPosAnalysis()
    End Sub

#End Region

#Region "Chart Handlers"

    Private Sub toolChartCopy_Click(sender As Object, e As EventArgs) Handles toolChartCopy.Click
        Clipboard.SetImage(ChartToImage())
    End Sub

    Private Sub toolChart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles toolChartType.SelectedIndexChanged, toolChartLegend.SelectedIndexChanged
        If blnUpdate Then UpdateChart()
    End Sub

    Private Sub toolResetView_Click(sender As Object, e As EventArgs) Handles toolResetView.Click
        ' Resets the zoom on both axes of the first chart area; with no area there is nothing to
        ' reset.
        If ctrlChart.ChartAreas.Count = 0 Then Return
        ctrlChart.ChartAreas(0).AxisX.ScaleView.ZoomReset()
        ctrlChart.ChartAreas(0).AxisY.ScaleView.ZoomReset()
    End Sub

    Private Sub ctrlChart_MouseMove(sender As Object, e As MouseEventArgs) Handles ctrlChart.MouseMove
        If ctrlChart.ChartAreas.Count = 0 OrElse ctrlChart.Series.Count = 0 Then Return
        Try
            Dim ca As ChartArea = ctrlChart.ChartAreas(0)
            ' X values on the chart are OLE Automation dates, hence FromOADate. An
            ' ArgumentException from the conversion clears the status text instead of failing.
            Dim dblX As Double = ca.AxisX.PixelPositionToValue(e.X)
            Dim dblY As Double = ca.AxisY.PixelPositionToValue(e.Y)
            statusChartLocation.Text = DateTime.FromOADate(dblX).ToString("yyyy-MM-dd HH:mm") & ", " & RetrieveChartValueString(dblY)
        Catch ex As ArgumentException
            statusChartLocation.Text = ""
        End Try
    End Sub

    Private Sub ctrlChart_MouseDown(sender As Object, e As MouseEventArgs) Handles ctrlChart.MouseDown
        Dim objHit As HitTestResult = ctrlChart.HitTest(e.X, e.Y)
        ' Only a click on a data point of a series counts.
        If objHit Is Nothing OrElse objHit.ChartElementType <> ChartElementType.DataPoint OrElse objHit.Series Is Nothing Then Return
        Dim objPoint As DataPoint = objHit.Series.Points(objHit.PointIndex)
        For Each lvItem As ListViewItem In lv.Items
            ' Points must carry the same TLEData as the list item's Tag; the match is by
            ' reference, and only the first match is selected and described in the status bar.
            If lvItem.Tag Is objPoint.Tag Then
                lv.SelectedItems.Clear()
                lvItem.Selected = True
                lvItem.EnsureVisible()
                statusChartText.Text = objHit.Series.Name & ": " & DateTime.FromOADate(objPoint.XValue).ToString("yyyy-MM-dd HH:mm:ss") & ", " & RetrieveChartValueString(objPoint.YValues(0))
                Exit For
            End If
        Next
    End Sub

#End Region

End Class
