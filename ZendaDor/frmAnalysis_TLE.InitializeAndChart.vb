' Sets up and persists the TLE analysis form. Initialize takes an InitObject and, when the
' satellite module is available, wires the plot event, builds the chart area, and resets the list
' view. It then copies saved options into the controls with fallback defaults, restores beam and
' list data, and draws every view; otherwise it shows a message panel instead. SaveData packs the
' live control state back into an InitObject, which UpdateLicence feeds to Initialize again. The
' Add methods and DrawChart depend on that initialized, unlocked state.
Option Strict On

Imports ZendaDor.ctrlBeamPlot
Imports ZendaDor.ctrlBeamPlotEnums
Imports ZendaDor.ctrlListViewExtended
Imports ZendaDor.ObserverPosition

Partial Public Class frmAnalysis_TLE
    Inherits frmDock
    Implements frmDockInterface

    Public WithEvents tabInput As TabPage

    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        ' Any other object leaves objInit untouched and shows the invalid-data panel; IsLocked is
        ' not changed in that branch.
        If TypeOf obj Is frmAnalysis_TLE.InitObject Then
            objInit = CType(obj, frmAnalysis_TLE.InitObject)

            If MODULE_SATELLITE.Available Then
                ' Initialize can run again through UpdateLicence, so the handler is removed before
                ' it is added to keep exactly one subscription.
                RemoveHandler ctrlBeamPlot.plot.SelectedObjectChanged, AddressOf plot_SelectedObjectChanged
                AddHandler ctrlBeamPlot.plot.SelectedObjectChanged, AddressOf plot_SelectedObjectChanged
                Initialize_Chart()

                'clear before populating with new
                lv.Columns.Clear()
                ' Clearing first stops a repeated Initialize from stacking old columns and rows
                ' under the restored ones.
                lv.Items.Clear()

                'set images
                toolExportText.Image = FileOperations.ImageTXT
                toolExportCSV.Image = FileOperations.ImageCSV
                il.Images.Add("DOCUMENT_TLE", My.Resources.document_tle)

                il.Images.Add("BEAM", My.Resources.beam)
                il.Images.Add("HISTORIC", My.Resources.history)

                tabBeam.ImageKey = "BEAM"
                tabHistoric.ImageKey = "HISTORIC"

                lv.SmallImageList = il

                'set times
                dtDate.Value = curTimeUTC
                dtTime.Value = curTimeUTC

                'set compatibility options
                chkPlotLine.Checked = objInit.chkShowOrbits
                chkRecentre.Checked = objInit.chkReCentreView

                ' A saved value below the track bar minimum, such as 0 from a default InitObject,
                ' falls back to 100 here and to 60 for step size.
                If objInit.intRefreshRate >= trackRefreshRate.Minimum Then
                    trackRefreshRate.Value = objInit.intRefreshRate
                Else
                    trackRefreshRate.Value = 100
                End If

                If objInit.intStepSize >= trackStepSize.Minimum Then
                    trackStepSize.Value = objInit.intStepSize
                Else
                    trackStepSize.Value = 60
                End If

                ' Orbit counts under 1 are raised to 1, so a saved 0 shows one past orbit.
                If objInit.numOrbitsPast < 1 Then
                    numOrbitsPast.Value = 1
                Else
                    numOrbitsPast.Value = objInit.numOrbitsPast
                End If
                If objInit.numOrbitsFuture < 1 Then
                    numOrbitsFuture.Value = 1
                Else
                    numOrbitsFuture.Value = objInit.numOrbitsFuture
                End If

                ' A negative index means no saved choice; the chart type falls back to the first
                ' entry and the legend to the second.
                If objInit.intChartType < 0 Then
                    toolChartType.SelectedIndex = 0
                Else
                    toolChartType.SelectedIndex = objInit.intChartType
                End If
                If objInit.intChartLegendType < 0 Then
                    toolChartLegend.SelectedIndex = 1
                Else
                    toolChartLegend.SelectedIndex = objInit.intChartLegendType
                End If

                ' plot 
                ctrlBeamPlot.Initialize(objInit.objBeamData)

                ' Without saved list data the list view gets its default setup; otherwise the
                ' saved columns and items are restored.
                If objInit.objListData Is Nothing Then
                    LV_Initialize(lv)
                Else
                    objInit.objListData.PopulateListView(lv)
                End If

                'show compatibility
                splitCompatibility.Panel2Collapsed = False
                splitCompatibility.Panel1Collapsed = True

                APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
                If settingsForm IsNot Nothing Then settingsForm.LoadFormSettings(Me, "", False)

                'flag this form as initialized to begin receiving commands
                Me.IsInitialized = True
                'licence is valid, therefore flag as unlocked
                Me.IsLocked = False


                ' Drawing runs only after every control holds its restored value, because each
                ' draw reads from those controls and the list view.
                DrawInputResultData()
                DrawBeamPlot(False)
                DrawChart()
                UpdateButtons()

                blnUpdate = True
            Else
                ' Only the licence branch shows the refresh button; the invalid-object branch
                ' hides it.
                lblCompatibility.Text = "You do not have a valid licence to view this TLE analysis data. Please check your licence details in the options."
                btnCompatibilityRefresh.Visible = True
                splitCompatibility.Panel1Collapsed = False
                splitCompatibility.Panel2Collapsed = True

                'flag this form as locked
                Me.IsLocked = True
            End If
        Else
            lblCompatibility.Text = "The initialization object associated with this TLE analysis data was not valid."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Before initialization this returns objInit as received, so a locked form keeps its stored
    ''' data unchanged across a save.
    ''' </summary>
    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        If Me.IsInitialized Then
            Return New frmAnalysis_TLE.InitObject(curTimeUTC, New ctrlBeamViewer.SaveData(ctrlBeamPlot), New ListViewData(lv), chkPlotLine.Checked, CInt(numOrbitsPast.Value), CInt(numOrbitsFuture.Value), chkRecentre.Checked, trackRefreshRate.Value, trackStepSize.Value, toolChartType.SelectedIndex, toolChartLegend.SelectedIndex)
        Else
            Return objInit
        End If
    End Function

    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
        Dim blnAvailable As Boolean = MODULE_SATELLITE.Available
        ' Equality means the lock state is stale: locked while now available (True = True) or
        ' unlocked while no longer available (False = False). Either case re-runs Initialize with
        ' the current data.
        If Me.IsLocked = blnAvailable Then
            Initialize(SaveData())
        End If
    End Sub

    Public Sub AddSpaceTrackData(ByVal strName As String, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        ' A form that is locked or not yet initialized gets one chance to re-check the licence
        ' before data is added.
        If Me.IsLocked OrElse Me.IsInitialized = False Then UpdateLicence()

        ' Re-checked because UpdateLicence can leave the form locked, and then the data is
        ' silently dropped.
        If Me.IsInitialized AndAlso Me.IsLocked = False Then
            AddData_SpaceTrack(strName, objDataSource, objCriteria)
        End If
    End Sub

    Public Sub AddUCSData(ByVal strName As String, ByVal objDataSource As OutputTreeObjects.DataSourceItem, ByVal objCriteria As SQL.Search.interfaceCriteria)
        If Me.IsLocked OrElse Me.IsInitialized = False Then UpdateLicence()

        If Me.IsInitialized AndAlso Me.IsLocked = False Then
            AddData_UCS(strName, objDataSource, objCriteria)
        End If
    End Sub

#Region "Chart Analysis"
    Private Sub Initialize_Chart()
        splitHistoric.Panel2.Controls.Add(ctrlChart)
        ctrlChart.Dock = DockStyle.Fill
        ctrlChart.BringToFront()
        ctrlChart.Palette = DataVisualization.Charting.ChartColorPalette.EarthTones

        'Chart Area setup
        Dim ca As DataVisualization.Charting.ChartArea = ctrlChart.ChartAreas.FindByName("Default")
        ' The existing "Default" area is reused when present, so calling this again does not add a
        ' second area.
        If ca Is Nothing Then ca = ctrlChart.ChartAreas.Add("Default")

        'setup x chart area
        ca.CursorX.IsUserEnabled = True
        ca.CursorX.IsUserSelectionEnabled = True
        ' An interval of 0 lets the cursor and selection move freely instead of snapping to fixed
        ' steps.
        ca.CursorX.Interval = 0 'seconds

        ca.AxisX.TitleFont = Me.Font
        ca.AxisX.Title = "Date/Time"
        ca.AxisX.LabelStyle.Font = Me.Font
        ca.AxisX.LabelStyle.IsStaggered = True 'alternates from bottom to top

        ca.AxisX.ScaleView.Zoomable = True

        'setup y chart area
        ca.CursorY.IsUserEnabled = True
        ca.CursorY.IsUserSelectionEnabled = True
        ca.CursorY.Interval = 0

        ca.AxisY.TitleFont = Me.Font
        ca.AxisY.Title = "Longitude (deg. E)"
        ca.AxisY.LabelStyle.Font = Me.Font
        ' The Y axis is not forced to include 0, so it fits the actual longitude range of the
        ' plotted data.
        ca.AxisY.IsStartedFromZero = False

        ca.AxisY.ScaleView.Zoomable = True
    End Sub

    ''' <summary>
    ''' Builds the per-satellite data set that UpdateChart plots, taken from the TLEData objects
    ''' tagged on the list view rows.
    ''' </summary>
    Private Sub DrawChart()
        'create dictionary of plotting arguments to list of TLEData objects
        Dim dictData As New Dictionary(Of String, List(Of TLEData))

        'find all objects included in list view
        For Each lvItem As ListViewItem In lv.Items
            ' Rows without a TLEData tag, such as placeholder rows, are skipped.
            If lvItem.Tag IsNot Nothing AndAlso TypeOf (lvItem.Tag) Is TLEData Then
                Dim dataTLE As TLEData = CType(lvItem.Tag, TLEData)

                'ignore error data
                If dataTLE.objResultEpoch.IsError = False Then

                    'group up all TLEData by satellite
                    Dim lstData As New List(Of TLEData)
                    ' The key combines name and number, so for example "ALPHA" with number 100
                    ' becomes "ALPHA (100)". Rows that share both values land in the same series.
                    Dim strName As String = dataTLE.objData.SatelliteName & " (" & dataTLE.objData.NoradNumber & ")"

                    ' An existing list is fetched and appended in place; a new list is added only
                    ' when the key is absent. Two rows for "ALPHA (100)" therefore end as one list
                    ' of two items.
                    If dictData.ContainsKey(strName) Then lstData = dictData.Item(strName)
                    lstData.Add(dataTLE)
                    If dictData.ContainsKey(strName) = False Then dictData.Add(strName, lstData)
                End If
            End If
        Next lvItem

        'add the dictionary tag to the control
        ctrlChart.Tag = dictData

        UpdateChart()
    End Sub

#End Region

End Class
