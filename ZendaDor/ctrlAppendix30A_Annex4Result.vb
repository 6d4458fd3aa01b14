' Shows the outcome of a coordination calculation, with a message panel for the waiting and empty
' states and a result panel that holds a frequency plot and a property grid. While a calculation
' runs, callers use the Show methods, and ShowLoading with a CancellationTokenSource turns the
' refresh button into a Cancel button. UpdateData stores the outcome in Data and then builds the
' result panel. The toolbar reads the same Data field to open the result in a new docked form,
' which is passed on through the ShowForm event, or to produce a report.
Imports System.Threading

Public Class ctrlAppendix30A_Annex4Result

    ''' <summary>
    ''' Set only by UpdateData. The toolbar handlers read Data.result without checking it, so they
    ''' rely on UpdateData having stored data that has a result.
    ''' </summary>
    Public Data As Appendix30AResultData = Nothing

    ''' <summary>
    ''' Stored by ShowLoading(_cs) and cancelled by the refresh button. The parameterless
    ''' ShowLoading leaves it unchanged and hides the button.
    ''' </summary>
    Private cs As CancellationTokenSource

    ''' <summary>
    ''' Event raised when a new window should be opened.
    ''' </summary>
    Public Event ShowForm As EventHandler(Of IFIC_Processing.ShowFormEventArgs)

    ''' <summary>
    ''' Each placeholder state shows the message panel, collapses the result panel and hides the
    ''' button, so no cancel can be requested from it.
    ''' </summary>
    Public Sub ShowNoItem()

        'Hide progress
        ctrlProgress.Visible = False
        lblCompatibility.Text = "No item selected."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True

    End Sub

    Public Sub ShowNoData()

        'Hide progress
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Double click on an item to show the details for that item."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True

    End Sub

    Public Sub ShowLoading()

        'Hide progress
        ctrlProgress.Visible = False
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Visible = False
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True

    End Sub


    ''' <summary>
    ''' The refresh button is reused as a Cancel button here. Its click handler calls cs.Cancel, so
    ''' the source is saved before the button becomes visible.
    ''' </summary>
    Public Sub ShowLoading(_cs As CancellationTokenSource)

        'Save cancellation token source
        cs = _cs

        'Show progress
        ctrlProgress.Visible = True
        lblCompatibility.Text = "Updating data please wait..."
        btnCompatibilityRefresh.Text = "Cancel"
        btnCompatibilityRefresh.Visible = True
        splitCompatibility.Panel1Collapsed = False
        splitCompatibility.Panel2Collapsed = True

    End Sub

    Public Sub ShowProgress(intProgress As Integer, strProgressText As String)

        ' An empty text keeps the current label, so ShowProgress(40, "") only moves the bar to 40.
        If strProgressText <> "" Then lblCompatibility.Text = strProgressText
        ctrlProgress.Value = intProgress

    End Sub


    ''' <summary>
    ''' A missing object or a missing result falls back to a message. Otherwise DisplayData fills
    ''' the result panel before the panels are swapped.
    ''' </summary>
    Public Sub UpdateData(_data As Appendix30AResultData)

        'Save data
        Data = _data

        'Hide progress if needed
        If Data Is Nothing OrElse Data.result Is Nothing Then

            'Hide progress
            ctrlProgress.Visible = False
            lblCompatibility.Text = "No Appendix 30A results found."
            btnCompatibilityRefresh.Visible = False
            splitCompatibility.Panel1Collapsed = False
            splitCompatibility.Panel2Collapsed = True

        Else 'Data exists

            'Display data
            DisplayData()

            'Show new data
            splitCompatibility.Panel1Collapsed = True
            splitCompatibility.Panel2Collapsed = False

        End If

    End Sub

    Protected Overridable Sub OnShowForm(e As IFIC_Processing.ShowFormEventArgs)
        RaiseEvent ShowForm(Me, e)
    End Sub


    ''' <summary>
    ''' Rebuilds the frequency plot as one diagram that holds every downlink and uplink frequency.
    ''' It then picks the grid wrapper that matches the exact runtime type of the result.
    ''' </summary>
    Private Sub DisplayData()

        'Clear the frequency table
        freqPlot.Clear()

        'Add all existing transponders to a list
        If Data IsNot Nothing Then

            'Create list of transponders
            Dim transponders As New List(Of ctrlFreqPlot.Transponder)
            ' The transponders get an empty label and are told apart only by their direction. Both
            ' freqDn.Data and freqUp.Data must be set.
            For Each freq As Frequency In Data.freqDn.Data
                transponders.Add(New ctrlFreqPlot.Transponder("", freq, ITUAPI.GIMS.Direction.Downlink))
            Next
            For Each freq As Frequency In Data.freqUp.Data
                transponders.Add(New ctrlFreqPlot.Transponder("", freq, ITUAPI.GIMS.Direction.Uplink))
            Next
            ' The order comes from the Transponder's own comparison, not from the order in which
            ' they were added.
            transponders.Sort()

            'Add all transponders on the same diagram
            Dim diagram As New ctrlFreqPlot.Diagram("Frequencies Applicable", transponders)
            diagram.blnShowTitle = False
            freqPlot.AddData(diagram)

            'Reset view
            freqPlot.ResetView()

            'Check type of result
            If Data.result.GetType Is GetType(Coordination.Appendix8.ResultCaseI_Downlink) Then

                'Display result
                Dim result As Coordination.Appendix8.ResultCaseI_Downlink = DirectCast(Data.result, Coordination.Appendix8.ResultCaseI_Downlink)

                'Display data
                Me.pg.SelectedObject = New frmAppendix8_Downlink.gResult(result.Result, result.freq.overlap(Frequency.enumType.MHz))

            ElseIf Data.result.GetType Is GetType(Coordination.Appendix8.ResultCaseI_Uplink) Then

                'Display result
                Dim result As Coordination.Appendix8.ResultCaseI_Uplink = DirectCast(Data.result, Coordination.Appendix8.ResultCaseI_Uplink)

                'Display data
                Me.pg.SelectedObject = New frmAppendix8_Uplink.gResult(result.Result, result.freq.overlap(Frequency.enumType.MHz))

            ElseIf Data.result.GetType Is GetType(Coordination.Appendix8.ResultCaseII) Then

                'Display result
                Dim result As Coordination.Appendix8.ResultCaseII = DirectCast(Data.result, Coordination.Appendix8.ResultCaseII)

                'Display data
                Me.pg.SelectedObject = New frmAppendix8_Bi.gResult(result.Result, result.freq.overlap(Frequency.enumType.MHz))

            ElseIf Data.result.GetType Is GetType(Coordination.Appendix8.ResultOverall_CaseI) Then

                'Display result
                Dim result As Coordination.Appendix8.ResultOverall_CaseI = DirectCast(Data.result, Coordination.Appendix8.ResultOverall_CaseI)

                'Display data
                pg.SelectedObject = New frmAppendix8_Overall_CaseI.gResult(
                            New frmAppendix8_Overall_CaseI.InputDataHolder(result).Data, Nothing)

            ElseIf Data.result.GetType Is GetType(Coordination.Appendix8.ResultOverall_CaseII) Then

                'Display result
                Dim result As Coordination.Appendix8.ResultOverall_CaseII = DirectCast(Data.result, Coordination.Appendix8.ResultOverall_CaseII)

                'Display data
                pg.SelectedObject = New frmAppendix8_Overall_CaseII.gResult(
                            New frmAppendix8_Overall_CaseII.InputDataHolder(result).Data, Nothing)

            End If

        End If

    End Sub

    ''' <summary>
    ''' One handler serves five toolbar items. It picks the branch by the sender's type, then by the
    ''' item's Name.
    ''' </summary>
    Private Sub tool_Click(sender As Object, e As EventArgs) Handles toolShowFreq.Click, toolOpenResult.Click, toolReport.ButtonClick, mnuReportDefault.Click, mnuReportCustom.Click

        If TypeOf sender Is ToolStripButton Then

            Dim tool As ToolStripButton = DirectCast(sender, ToolStripButton)
            Select Case tool.Name
                Case toolShowFreq.Name
                    ' When the button is checked, the frequency panel of splitMain is shown; when
                    ' it is unchecked, that panel is collapsed.
                    splitMain.Panel2Collapsed = Not toolShowFreq.Checked


                Case toolOpenResult.Name

                    'Show a new form
                    Dim objDockContent As Object = Nothing
                    ' GenerateOutputForm fills objDockContent by reference. When no form comes
                    ' back, the event is not raised.
                    Dim frm As frmDock = ctrlCoordinationRequirements.GenerateOutputForm(Data.result, objDockContent)
                    If frm IsNot Nothing Then OnShowForm(New IFIC_Processing.ShowFormEventArgs(frm, objDockContent))

            End Select

        ElseIf TypeOf sender Is ToolStripSplitButton Then

            Dim tool As ToolStripSplitButton = DirectCast(sender, ToolStripSplitButton)
            If tool.Name = toolReport.Name Then

                ' Clicking the main part of the split button re-enters this handler with
                ' mnuReportDefault as the sender, so it produces the default report.
                tool_Click(mnuReportDefault, Nothing)

            End If

        ElseIf TypeOf sender Is ToolStripMenuItem Then

            Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Select Case menu.Name
                Case mnuReportDefault.Name

                    ctrlCoordinationRequirements.GenerateOutputReportDefault(Me.ParentForm, Data.result)


                Case mnuReportCustom.Name

                    ctrlCoordinationRequirements.GenerateOutputReportCustom(Me.ParentForm, Data.result)

            End Select

        End If

    End Sub


    Private Sub btnCompatibilityRefresh_Click(sender As Object, e As EventArgs) Handles btnCompatibilityRefresh.Click

        'Cancel the running calculation
        cs.Cancel()

    End Sub

    ''' <summary>
    ''' Results for compatibility check
    ''' </summary>
    <Serializable()>
    Public Class Appendix30AResultData

        ''' <summary>
        ''' Holds the uplink and downlink frequency sets together with the result they produced. The
        ''' class is marked Serializable.
        ''' </summary>
        Public freqUp As Frequencies
        Public freqDn As Frequencies
        Public result As Coordination.Appendix8.ResultOutput

        Public Sub New(_freqUp As Frequencies, _freqDn As Frequencies, _result As Coordination.Appendix8.ResultOutput)

            freqUp = _freqUp
            freqDn = _freqDn
            result = _result

        End Sub

        Public Function Clone() As Appendix30AResultData
            ' Copies each field through its own Clone method. If any of the three fields is
            ' Nothing, the call throws a NullReferenceException.
            Return New Appendix30AResultData(freqUp.Clone, freqDn.Clone, result.Clone)
        End Function

    End Class

End Class
