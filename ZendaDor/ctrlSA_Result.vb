Imports System.Threading
Imports WeifenLuo.WinFormsUI.Docking
Imports ITU_Plots
Imports ITUAPI

Public Class ctrlSA_Result
    Dim cs As CancellationTokenSource

    ''' <summary>
    ''' Show control without any data. Hide progress control and label. Hide refresh button.
    ''' </summary>
    Public Sub ShowNoData()
        'no itu data
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        btnCompatibilityRefresh.Visible = False
        'show satellite table
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub ShowNoItem()
        'no itu data
        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False
        'show satellite table
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Show progress.
    ''' </summary>
    Public Sub ShowLoading(ByVal _cs As CancellationTokenSource)
        'cancel token
        cs = _cs
        'show progress control
        ctrlProgress.Visible = True
        'show loading message
        lblCompatibility.Text = ("Updating data please wait...")
        'show refresh button as 'cancel'
        btnCompatibilityRefresh.Text = "Cancel"
        ' While loading, the refresh button acts as the cancel button.
        btnCompatibilityRefresh.Visible = True
        'show satellite table
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Update progress
    ''' </summary>
    Public Sub ShowProgress(ByVal intProgress As Integer, ByVal strProgressText As String)
        'show progress text
        If strProgressText <> "" Then lblCompatibility.Text = strProgressText
        'show progress
        ctrlProgress.Value = intProgress
    End Sub

    ''' <summary>
    ''' Show custom message in the progress label.
    ''' </summary>
    Public Sub ShowMessage(ByVal strMessage As String)
        'no itu data
        ctrlProgress.Visible = False
        'show message label
        lblCompatibility.Text = strMessage
        btnCompatibilityRefresh.Visible = False
        'show satellite table
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True
    End Sub

    Public Sub UpdateData(ByVal lstCountry As List(Of String), ByVal iNotice As Coordination.Data.cNoticeData)
        ' Panel1 holds the status message and Panel2 the results, and each branch collapses one of
        ' them so only one is shown.
        If iNotice Is Nothing Then
            'no itu data
            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Article 23.13B results found."
            btnCompatibilityRefresh.Visible = False
            'show satellite table
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True
        Else
            ' The data is drawn before Panel2 is expanded, so the results appear already
            ' populated.
            DisplayData(lstCountry, iNotice)
            'show info
            splitCompatibility.Panel1Collapsed = True
            splitCompatibility.Panel2Collapsed = False
        End If
    End Sub

    Private Sub DisplayData(ByVal lstCountry As List(Of String), ByVal iNotice As Coordination.Data.cNoticeData)
        'clear freq plot
        freqPlot.Clear()

        'populate beam data
        If iNotice IsNot Nothing Then
            ' The viewer is reinitialised and emptied first so diagrams from a previously shown
            ' notice are not left on the map.
            cBeam.Initialize(Nothing)

            cBeam.Data.Clear()
            ' Without an orbital position no beam or service area is drawn, but the frequency plot
            ' below is still built.
            If iNotice.OrbitalPosition.HasValue Then
                ' The map is centred on the satellite's orbital longitude at latitude 0.
                cBeam.MasterViewPosition = New PointF(iNotice.OrbitalPosition.Value, 0)

                'add beam and sa data
                For Each item In iNotice.Beams
                    'add gain contour
                    Dim iGainContour As New BeamDataObjects.bContourData(item.Diagrams.antennaCO, iNotice.OrbitalPosition.Value, True)
                    iGainContour.DiagramName = "Gain Contour Diagram"
                    ' The gain contour is added before the service areas of the same beam.
                    cBeam.Data.Add(iGainContour.ToBeamDiagram(Nothing, Nothing))

                    'add service area
                    For Each sa In item.Groups
                        Dim iSA As New BeamDataObjects.bServiceAreaData(item.Diagrams.FindSA(sa.SANumber, True), iNotice.OrbitalPosition.Value, "SA", sa.SANumber.ToString, True)
                        iSA.DiagramName = "Service Area Diagram"
                        iSA.blnCustomEditable = False
                        cBeam.Data.Add(iSA.ToBeamDiagram(Nothing, Nothing))
                    Next
                Next

                'plot orverlapping countries
                Dim iSAData As New BeamDataObjects.bServiceAreaData(New ServiceArea_SpaceStation.Custom(ConstructServiceAreaData(lstCountry)), iNotice.OrbitalPosition.Value, "SA", "1", True)
                iSAData.DiagramName = "Overlapping Countries"
                ' The overlapping countries are drawn in dark green to set them apart from the
                ' service area diagrams.
                iSAData.DiagramColor = Color.DarkGreen
                iSAData.blnCustomEditable = False
                cBeam.Data.Add(iSAData.ToBeamDiagram(Nothing, Nothing))

                'display beam
                cBeam.RefreshPlot(True)
            End If

            ' Only uplink and downlink beams add transponders. Beams with any other direction add
            ' nothing to the plot.
            Dim lstFreq As New List(Of ctrlFreqPlot.Transponder)
            'get the frequencies
            For Each item In iNotice.Beams
                Select Case item.Direction
                    Case FilingData.BeamData.typEmissionDirection.Uplink
                        'add the items to list
                        For Each freq In item.ToFrequencies.Data
                            lstFreq.Add(New ctrlFreqPlot.Transponder("", freq, ITUAPI.GIMS.Direction.Uplink))
                        Next
                    Case FilingData.BeamData.typEmissionDirection.Downlink
                        'add the items to list
                        For Each freq In item.ToFrequencies.Data
                            lstFreq.Add(New ctrlFreqPlot.Transponder("", freq, ITUAPI.GIMS.Direction.Downlink))
                        Next
                End Select
            Next
            'sort
            lstFreq.Sort()
            'create map
            Dim iFreqPlot As New ctrlFreqPlot.Diagram("Frequencies Applicable", lstFreq)
            iFreqPlot.blnShowTitle = False
            freqPlot.AddData(iFreqPlot)
            freqPlot.ResetView()
        End If
    End Sub
    ''' <summary>
    ''' Construct overlapping SA data from list of countries
    ''' </summary>
    Private Function ConstructServiceAreaData(ByVal lstCountry As List(Of String)) As ITUAPI.GIMS.ServiceArea_Data
        ' The Finally releases the IDWM lock on every exit, so a country lookup that throws
        ' part-way does not leave the lock held.
        Try
            'lock
            Main.ITU_IDWM.Lock()
            'create sa data structure
            Dim oSAData As New GIMS.ServiceArea_Data
            'loop thru each country
            For Each strCountry In lstCountry
                ' Each country becomes one region named "IDWM:" plus the country, with its window
                ' points converted from radians to degrees. An empty list gives a service area
                ' with no regions.
                oSAData.AddRegion(New GIMS.Elements.ServiceArea_Region With {.Name = "IDWM:" & strCountry, .pos = BeamDataObjects.GlobalRoutines.PointsRadToDeg(Main.ITU_IDWM.RetrieveCountryWindow(strCountry).ToArray).ToArray})
            Next
            'return
            Return oSAData
        Finally
            'unlock idwm
            Main.ITU_IDWM.UnLock()
        End Try
    End Function

#Region "Control Events"
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolShowFreq.Click
        If TypeOf sender Is ToolStripButton Then
            'show freq
            If CType(sender, ToolStripButton).Name = toolShowFreq.Name Then
                ' Panel2 holds the frequency group, so unchecking the button hides the frequency
                ' plot.
                splitMain.Panel2Collapsed = Not toolShowFreq.Checked
            End If
        End If
    End Sub

    ''' <summary>
    ''' This cancels the token source passed to the most recent ShowLoading call. The loading task
    ''' has to observe that token for the cancel to take effect.
    ''' </summary>
    Private Sub btnCompatibilityRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCompatibilityRefresh.Click
        'cancel the progress
        cs.Cancel()
    End Sub
#End Region
End Class
