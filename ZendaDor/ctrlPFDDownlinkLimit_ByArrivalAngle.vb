' A user control for editing one downlink PFD limit set by two angles of arrival, two PFD values
' and a reference bandwidth. It also plots that limit against angle of arrival. Initialize loads a
' data object into the text boxes. After that, each edit runs ValidateData, which copies the text
' into Data and marks bad fields in the error provider. The edit then raises DataChanged and
' redraws the chart whenever IsError finds no numeric field flagged.
Imports System.Windows.Forms.DataVisualization.Charting


Public Class ctrlPFDDownlinkLimit_ByArrivalAngle

  ''' <summary>
  ''' Set by Initialize, then updated field by field by ValidateData; the chart always plots this
  ''' object.
  ''' </summary>
  Public Data As PFD_Downlink_Limits.CustomAngleOfArrival  ' Holds the data for this limit.
  Public Event DataChanged As EventHandler

  ''' <summary>
  ''' Stays True until Initialize has filled every text box, so those assignments skip validation
  ''' and DataChanged.
  ''' </summary>
  Private blnInitializing As Boolean = True
  ''' <summary>
  ''' Created in code rather than by the designer; the constructor docks it into pnlChart.
  ''' </summary>
  Private WithEvents ctrlChart As New DataVisualization.Charting.Chart

  Public ReadOnly Property DataName As String
    Get
      Return txtName.Text
    End Get
  End Property
  Public ReadOnly Property DataDescription As String
    Get
      Return txtDescription.Text
    End Get
  End Property

  ''' <summary>
  ''' CType from String throws InvalidCastException for non-numeric text and OverflowException for
  ''' out-of-range text; ValidateData catches exactly these two.
  ''' </summary>
  Public ReadOnly Property PFD1 As Single
    Get
      Return CType(txtPFD1.Text, Single)
    End Get
  End Property
  Public ReadOnly Property PFD2 As Single
    Get
      Return CType(txtPFD2.Text, Single)
    End Get
  End Property
  Public ReadOnly Property Angle1 As Single
    Get
      Return CType(txtAngle1.Text, Single)
    End Get
  End Property
  Public ReadOnly Property Angle2 As Single
    Get
      Return CType(txtAngle2.Text, Single)
    End Get
  End Property
  Public ReadOnly Property ReferenceBW As Single
    Get
      Return CType(txtRefBW.Text, Single)
    End Get
  End Property


  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()
    pnlChart.Controls.Add(ctrlChart)
    ctrlChart.Dock = DockStyle.Fill

    ' Add any initialization after the InitializeComponent() call.
    ctrlChart.Palette = DataVisualization.Charting.ChartColorPalette.Excel
    With ctrlChart.ChartAreas.Add("Default")
      .CursorX.IsUserEnabled = True
      .CursorX.IsUserSelectionEnabled = True
      ' An interval of zero lets the cursor sit at any X value instead of snapping to whole units.
      .CursorX.Interval = 0

      .AxisX.TitleFont = Font
      .AxisX.Title = "Angle of Arrival (°)"
      .AxisX.LabelStyle.Font = Font
      .AxisX.LabelStyle.IsStaggered = False
      .AxisX.Minimum = 0
      .AxisX.Maximum = 90
      .AxisX.ScaleView.Zoomable = True

      .CursorY.IsUserEnabled = True
      .CursorY.IsUserSelectionEnabled = True
      .CursorY.Interval = 0

      .AxisY.TitleFont = Font
      .AxisY.Title = "PFD (dB(W/m².RefBW))"
      .AxisY.LabelStyle.Font = Font
      ' Lets the Y range follow the plotted PFD values instead of always including zero.
      .AxisY.IsStartedFromZero = False
      .AxisY.ScaleView.Zoomable = True
    End With
  End Sub


  Public Sub Initialize(ByVal _data As PFD_Downlink_Limits.CustomAngleOfArrival)
    ' Initializes the control with the data object.

    If _data Is Nothing Then
      Data = New PFD_Downlink_Limits.CustomAngleOfArrival
    Else
      ' Keeps the result of Clone, so edits go to that object rather than directly to the caller's
      ' reference.
      Data = CType(_data.Clone, PFD_Downlink_Limits.CustomAngleOfArrival)
    End If

    txtName.Text = Data.Name
    txtDescription.Text = Data.Description
    txtPFD1.Text = Data.PFD1.ToString
    txtPFD2.Text = Data.PFD2.ToString
    txtAngle1.Text = Data.Angle1.ToString
    txtAngle2.Text = Data.Angle2.ToString
    txtRefBW.Text = Data.PFD_ReferenceBandwidth.ToString

    ' Cleared only after all seven fields are set; each assignment above still fires
    ' txt_TextChanged, which can redraw the chart.
    blnInitializing = False
  End Sub

  Public Function IsError() As Boolean
    ' An empty message means the field passed; name and description are never flagged, so they are
    ' not checked.
    Return (Not err.GetError(txtPFD1) = "" _
    OrElse Not err.GetError(txtPFD2) = "" _
    OrElse Not err.GetError(txtAngle1) = "" _
    OrElse Not err.GetError(txtAngle2) = "" _
    OrElse Not err.GetError(txtRefBW) = "")
  End Function

  Protected Overridable Sub OnDataChanged()
    RaiseEvent DataChanged(Me, EventArgs.Empty)
  End Sub

  Private Sub ValidateData()
    ' Validates the data to make sure it is acceptable.  If
    ' an error is found, it is place in the error control (err) which is
    ' associated with each control.

    Data.Name = DataName
    Data.Description = DataDescription

    ' Each field's message is cleared before re-checking, so a corrected field drops its old
    ' error.
    err.SetError(txtPFD1, "")
    Try
      Data.PFD1 = PFD1
    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
      err.SetError(txtPFD1, "Unable to convert '" & txtPFD1.Text & "' to numeric data.")
    End Try


    err.SetError(txtPFD2, "")
    Try
      Data.PFD2 = PFD2
    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
      err.SetError(txtPFD2, "Unable to convert '" & txtPFD2.Text & "' to numeric data.")
    End Try

    err.SetError(txtAngle1, "")
    Try
      Dim Value As Single = Angle1
      If Value < 0 OrElse Value > 90 Then err.SetError(txtAngle1, "Angle must be between 0 and 90")
      ' Stored even when out of range; the error set just above makes IsError true, which stops
      ' the chart from redrawing.
      Data.Angle1 = Value
    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
      err.SetError(txtAngle1, "Unable to convert '" & txtAngle1.Text & "' to numeric data.")
    End Try

    err.SetError(txtAngle2, "")
    Try
      Dim Value As Single = Angle2
      If Value < 0 OrElse Value > 90 Then err.SetError(txtAngle2, "Angle must be between 0 and 90")
      ' SetError replaces any earlier message, so an order error hides a range error. Angle1 is
      ' parsed again here, and the order check is skipped when its text is not numeric.
      If IsNumeric(txtAngle1.Text) AndAlso Value < Angle1 Then err.SetError(txtAngle2, "Angle must be greatr than the first angle specified")
      Data.Angle2 = Value
    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
      err.SetError(txtAngle2, "Unable to convert '" & txtAngle2.Text & "' to numeric data.")
    End Try

    err.SetError(txtRefBW, "")
    Try
      Data.PFD_ReferenceBandwidth = ReferenceBW
    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
      err.SetError(txtRefBW, "Unable to convert '" & txtRefBW.Text & "' to numeric data.")
    End Try


  End Sub


  Private Sub DrawChart()
    ' Removing the old series first keeps each redraw down to a single line.
    ctrlChart.Series.Clear()

    Dim Point As DataPoint
    Dim series As DataVisualization.Charting.Series = ctrlChart.Series.Add("PFD Limit")
    series.ChartType = DataVisualization.Charting.SeriesChartType.Line
    series.BorderWidth = 2
    series.MarkerStyle = DataVisualization.Charting.MarkerStyle.None
    series.XValueType = DataVisualization.Charting.ChartValueType.Double
    series.YValueType = DataVisualization.Charting.ChartValueType.Double

    ' Samples every whole degree from 0 to 90, giving 91 points to match the fixed 0–90 X axis.
    For x As Integer = 0 To 90
      Point = New DataPoint(x, Data.PFDByAngleOfArrival(x))
      series.Points.Add(Point)
    Next
    series.Sort(PointSortOrder.Ascending, "X")
  End Sub

  Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPFD1.TextChanged, txtPFD2.TextChanged, txtRefBW.TextChanged, txtName.TextChanged, txtDescription.TextChanged, txtAngle1.TextChanged, txtAngle2.TextChanged
    If Not blnInitializing Then
      ValidateData()
      OnDataChanged()
    End If
    ' Runs even while initializing, when no errors have been set yet, so the chart draws from the
    ' newly loaded Data.
    If Not IsError() Then DrawChart()
  End Sub

End Class
