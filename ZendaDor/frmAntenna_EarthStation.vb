''' <summary>
''' Lets the user edit an earth station antenna pattern as one of three kinds (APL, built-in or
''' custom) and plots the gain of the current pattern. Each kind has its own editor control, and all
''' three are stacked in pnlData. Initialize clones the incoming data into the matching per-kind
''' field and then selects that kind in the combo, whose handler shows the right control. Each
''' control's DataChanged event stores its data back in its per-kind field and in Data, then redraws
''' the plot.
''' </summary>
Public Class frmAntenna_EarthStation

    ''' <summary>
    ''' Set only by Initialize and by DataChanged, so switching kinds in the combo without editing
    ''' leaves it holding the previous kind's data.
    ''' </summary>
    Public Data As Antenna_EarthStation.interfaceEarthStationAntenna

    Private WithEvents ctrlAPL As New ctrlAntenna_EarthStation_APL
    Private WithEvents ctrlBuiltIn As New ctrlAntenna_EarthStation_BuiltIn
    Private WithEvents ctrlCustom As New ctrlAntenna_EarthStation_Custom

    ''' <summary>
    ''' One working object per kind, so edits to each kind survive switching between kinds; each
    ''' stays Nothing until Initialize clones into it or its kind is first selected.
    ''' </summary>
    Private Data_APL As Antenna_EarthStation.APL
    Private Data_BuiltIn As Antenna_EarthStation.BuiltIn
    Private Data_Custom As Antenna_EarthStation.Custom

    ''' <summary>
    ''' Copied onto every APL object this form creates or receives, so its pattern matches the
    ''' form's polarisation.
    ''' </summary>
    Private blnCoPolar As Boolean

    Public Sub New()
        InitializeComponent()

        'Set controls
        ctrlAPL.Dock = DockStyle.Fill
        pnlData.Controls.Add(ctrlAPL)
        ' All three controls fill the same panel and start hidden; the combo handler makes exactly
        ' one visible.
        ctrlAPL.Visible = False

        ctrlBuiltIn.Dock = DockStyle.Fill
        pnlData.Controls.Add(ctrlBuiltIn)
        ctrlBuiltIn.Visible = False

        ctrlCustom.Dock = DockStyle.Fill
        pnlData.Controls.Add(ctrlCustom)
        ctrlCustom.Visible = False

    End Sub

    Public Sub Initialize(ByVal _blnCoPolar As Boolean, ByVal _data As Antenna_EarthStation.interfaceEarthStationAntenna)

        If _blnCoPolar = True Then
            Me.Text = "Co-Polar Earth Station Antenna"
        Else
            Me.Text = "Cross-Polar Earth Station Antenna"
        End If

        Me.Data = _data
        blnCoPolar = _blnCoPolar

        'Set controls based on current type
        If TypeOf (_data) Is Antenna_EarthStation.APL Then
            ' Setting SelectedIndex raises SelectedIndexChanged when the index changes, which
            ' passes this clone to the APL control; data of any other type selects nothing and
            ' shows no control.
            Data_APL = _data.Clone
            Data_APL.blnCoPolar = _blnCoPolar
            cmbType.SelectedIndex = 0
        ElseIf TypeOf (_data) Is Antenna_EarthStation.BuiltIn Then
            Data_BuiltIn = _data.Clone
            cmbType.SelectedIndex = 1
        ElseIf TypeOf (_data) Is Antenna_EarthStation.Custom Then
            Data_Custom = _data.Clone
            cmbType.SelectedIndex = 2
        End If

    End Sub

    Private Sub PerformDataChange(ByVal _data As Antenna_EarthStation.interfaceEarthStationAntenna)
        'Store new data
        Me.Data = _data
        'Clear Error
        err.SetError(cmbType, "")
        'Redraw the plot
        plot.Data.Clear()

        Try
            ' An empty or Nothing list adds no curve, so the plot is left blank with no error
            ' shown.
            Dim lst = Data.lstGain(Nothing, Nothing, 0.01, 180, 100)

            Dim gainES As ctrlAntennaPlotViewer.DiagramES
            If lst IsNot Nothing AndAlso lst.Count > 0 Then
                gainES = New ctrlAntennaPlotViewer.DiagramES(Data.ToString, Color.Black, _data)
                plot.Data.Add(gainES)
            End If


        Catch ex As Antenna_EarthStation.Antenna_EarthStationException
            ' Only these two exception types become an error mark on the combo; any other
            ' exception reaches whoever raised DataChanged.
            err.SetError(cmbType, ex.Message)
        Catch ex As ITUAPI.APL.APLException
            err.SetError(cmbType, "APL Error: " & ex.Message)
        End Try

        ' Runs even after a caught error, so the cleared plot is what appears.
        plot.RefreshPlot()
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                OpenHelp(Me, "ESAntennaPlotterDialog")
        End Select
    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        Select Case cmbType.SelectedIndex
            Case 0 'APL
                ' The colon puts the polarity assignment inside the single-line If, so it runs
                ' only for a newly created APL object.
                If Data_APL Is Nothing Then Data_APL = New Antenna_EarthStation.APL : Data_APL.blnCoPolar = blnCoPolar
                ctrlAPL.Initialize(Data_APL)

                ctrlBuiltIn.Visible = False
                ctrlCustom.Visible = False
                ctrlAPL.Visible = True

            Case 1 'Built In
                ' A new built-in pattern defaults to REC_S580_6.
                If Data_BuiltIn Is Nothing Then Data_BuiltIn = New Antenna_EarthStation.BuiltIn(Antenna_EarthStation.BuiltIn.typAntenna.REC_S580_6)
                ctrlBuiltIn.Initialize(Data_BuiltIn)

                ctrlCustom.Visible = False
                ctrlAPL.Visible = False
                ctrlBuiltIn.Visible = True

            Case 2 'Custom
                If Data_Custom Is Nothing Then Data_Custom = New Antenna_EarthStation.Custom
                ctrlCustom.Initialize(Data_Custom)


                ctrlAPL.Visible = False
                ctrlBuiltIn.Visible = False
                ctrlCustom.Visible = True


        End Select
    End Sub

    Private Sub ctrl_DataChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctrlAPL.DataChanged, ctrlBuiltIn.DataChanged, ctrlCustom.DataChanged
        ' Each branch updates only its own kind's field, so the other kinds keep their last edits.
        Select Case sender.GetType
            Case GetType(ctrlAntenna_EarthStation_APL)
                Dim ctrl As ctrlAntenna_EarthStation_APL = CType(sender, ctrlAntenna_EarthStation_APL)
                Data_APL = ctrl.Data
                PerformDataChange(ctrl.Data)

            Case GetType(ctrlAntenna_EarthStation_BuiltIn)
                Dim ctrl As ctrlAntenna_EarthStation_BuiltIn = CType(sender, ctrlAntenna_EarthStation_BuiltIn)
                Data_BuiltIn = ctrl.Data
                PerformDataChange(ctrl.Data)

            Case GetType(ctrlAntenna_EarthStation_Custom)
                Dim ctrl As ctrlAntenna_EarthStation_Custom = CType(sender, ctrlAntenna_EarthStation_Custom)
                Data_Custom = ctrl.Data
                PerformDataChange(ctrl.Data)

        End Select
    End Sub

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Form layout is restored under the form's Name when it is shown and saved under the same
        ' key when it closes.
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
    End Sub

    Private Sub frmSearch_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        APP_SETTINGS.SaveFormSettings(Me, Me.Name, False, False)
    End Sub
End Class
