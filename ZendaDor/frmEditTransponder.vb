''' <summary>
''' Dialog for one frequency plotter transponder: name, start and stop frequency in MHz and
''' direction. OK is refused until both frequencies parse and the stop is above the start.
''' </summary>
Public Class frmEditTransponder
    Inherits frmTransponderDialog

    ''' <summary>
    ''' objTransponder is the caller's object, and it is changed in place only when OK passes
    ''' validation.
    ''' </summary>
    Private objTransponder As ctrlFreqPlot.Transponder
    Private txtName As New TextBox With {.Width = 200}
    Private txtMin As New TextBox With {.Width = 120}
    Private txtMax As New TextBox With {.Width = 120}
    ''' <summary>
    ''' DropDownList limits the choice to the two listed entries. Index 0 means uplink and index 1
    ''' means downlink, as the Direction property maps them.
    ''' </summary>
    Private cmbDirection As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}

    Public Sub New()
        cmbDirection.Items.AddRange(New Object() {"Uplink", "Downlink"})
        LayoutFields("Transponder", {New KeyValuePair(Of String, Control)("Name:", txtName), New KeyValuePair(Of String, Control)("Start (MHz):", txtMin),
                     New KeyValuePair(Of String, Control)("Stop (MHz):", txtMax), New KeyValuePair(Of String, Control)("Direction:", cmbDirection)})
    End Sub

    Public Sub Initialize(ByVal obj As ctrlFreqPlot.Transponder, ByVal strTitle As String)
        objTransponder = obj
        Text = strTitle
        txtName.Text = obj.Name
        ' The frequencies are filled in only when Data exists and its Max is above 0. Otherwise
        ' the boxes stay empty and OK asks for them.
        If obj.Data IsNot Nothing AndAlso obj.Data.Max > 0 Then
            txtMin.Text = obj.Data.Minimum(Global.ZendaDor.Frequency.enumType.MHz).ToString
            txtMax.Text = obj.Data.Maximum(Global.ZendaDor.Frequency.enumType.MHz).ToString
        End If
        ' Any direction other than Downlink is shown as Uplink.
        cmbDirection.SelectedIndex = If(obj.Direction = ITUAPI.GIMS.Direction.Downlink, 1, 0)
    End Sub

    ''' <summary>The transponder given to Initialize, holding the entered values after OK.</summary>
    Public ReadOnly Property Transponder As ctrlFreqPlot.Transponder
        Get
            Return objTransponder
        End Get
    End Property

    Public ReadOnly Property TransponderName As String
        Get
            Return txtName.Text
        End Get
    End Property

    Public ReadOnly Property Frequency As Frequency
        Get
            ' The MHz text is converted to a Long in Hz, so 5925.5 gives 5925500000. Unparsable
            ' text throws here, so this should only be read after OK has validated it.
            Return New Frequency(CLng(CDec(txtMin.Text) * 1000000D), CLng(CDec(txtMax.Text) * 1000000D))
        End Get
    End Property

    Public ReadOnly Property Direction As ITUAPI.GIMS.Direction
        Get
            Return If(cmbDirection.SelectedIndex = 1, ITUAPI.GIMS.Direction.Downlink, ITUAPI.GIMS.Direction.Uplink)
        End Get
    End Property

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim dMin, dMax As Decimal
        err.SetError(txtMin, If(Decimal.TryParse(txtMin.Text, dMin) AndAlso dMin >= 0, "", "Enter the start frequency in MHz."))
        ' The stop must parse, exceed the start and stay below Long.MaxValue / 1e6 so that the Hz
        ' value fits a Long. If the start fails to parse, dMin is 0 and the stop is compared with
        ' 0.
        err.SetError(txtMax, If(Decimal.TryParse(txtMax.Text, dMax) AndAlso dMax > dMin, If(dMax < Long.MaxValue / 1000000D, "", "The stop frequency is too large."), "Enter a stop frequency in MHz above the start."))
        ' Any error leaves the dialog open and the transponder untouched.
        If err.GetError(txtMin) <> "" OrElse err.GetError(txtMax) <> "" Then Return
        objTransponder.Name = TransponderName
        objTransponder.Data = Frequency
        objTransponder.Direction = Direction
        DialogResult = DialogResult.OK
    End Sub
End Class
