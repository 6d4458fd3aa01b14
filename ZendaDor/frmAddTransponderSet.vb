''' <summary>
''' Dialog that builds a set of evenly spaced transponders: a name prefix, the first centre
''' frequency, the bandwidth and spacing in MHz, how many, and one direction for all.
''' </summary>
Public Class frmAddTransponderSet
    Inherits frmTransponderDialog

    ''' <summary>
    ''' Holds the transponders built by the last accepted OK; Initialize empties it and each
    ''' accepted OK refills it.
    ''' </summary>
    Public Data As New List(Of ctrlFreqPlot.Transponder)

    Private txtName As New TextBox With {.Width = 200, .Text = "Tx"}
    Private txtCentre As New TextBox With {.Width = 120}
    Private txtBandwidth As New TextBox With {.Width = 120, .Text = "36"}
    Private txtSpacing As New TextBox With {.Width = 120, .Text = "40"}
    Private numCount As New NumericUpDown With {.Minimum = 1, .Maximum = 1000, .Value = 12}
    Private cmbDirection As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}

    Public Sub New()
        cmbDirection.Items.AddRange(New Object() {"Uplink", "Downlink"})
        LayoutFields("Add Transponder Set", {New KeyValuePair(Of String, Control)("Name prefix:", txtName), New KeyValuePair(Of String, Control)("First centre (MHz):", txtCentre),
                     New KeyValuePair(Of String, Control)("Bandwidth (MHz):", txtBandwidth), New KeyValuePair(Of String, Control)("Spacing (MHz):", txtSpacing),
                     New KeyValuePair(Of String, Control)("Number:", numCount), New KeyValuePair(Of String, Control)("Direction:", cmbDirection)})
    End Sub

    ''' <summary>
    ''' Call before showing the dialog, so that a cancelled dialog leaves Data empty and the
    ''' direction starts at Uplink.
    ''' </summary>
    Public Sub Initialize()
        Data.Clear()
        cmbDirection.SelectedIndex = 0
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim dCentre, dBW, dSpacing As Decimal
        ' Each check sets or clears its field's error, and an empty error string marks the field
        ' as valid.
        err.SetError(txtCentre, If(Decimal.TryParse(txtCentre.Text, dCentre) AndAlso dCentre > 0, "", "Enter the first centre frequency in MHz."))
        err.SetError(txtBandwidth, If(Decimal.TryParse(txtBandwidth.Text, dBW) AndAlso dBW > 0, "", "Enter a bandwidth above 0 MHz."))
        err.SetError(txtSpacing, If(Decimal.TryParse(txtSpacing.Text, dSpacing) AndAlso dSpacing >= 0, "", "Enter the spacing in MHz."))
        ' The top edge of the last transponder must fit a Frequency, which holds Hz in a Long.
        If Not ((CDbl(dCentre) + CDbl(numCount.Value - 1) * CDbl(dSpacing) + CDbl(dBW) / 2) * 1000000.0 < Long.MaxValue) Then err.SetError(txtCentre, "The set reaches above the highest frequency.")
        ' While any error is set, the dialog stays open and Data keeps its earlier contents.
        If err.GetError(txtCentre) <> "" OrElse err.GetError(txtBandwidth) <> "" OrElse err.GetError(txtSpacing) <> "" Then Return
        ' Index 1 is Downlink; any other selection gives Uplink.
        Dim typDir = If(cmbDirection.SelectedIndex = 1, ITUAPI.GIMS.Direction.Downlink, ITUAPI.GIMS.Direction.Uplink)
        Data.Clear()
        For i As Integer = 0 To CInt(numCount.Value) - 1
            ' With the defaults and a first centre of 3700, the third transponder (i = 2) has its
            ' centre at 3780 MHz. Its edges are 3762 and 3798 MHz, stored as 3762000000 and
            ' 3798000000 Hz, and it is named "Tx3". A spacing of 0 puts every transponder on the
            ' same band.
            Dim c As Decimal = dCentre + i * dSpacing
            Data.Add(New ctrlFreqPlot.Transponder(txtName.Text & (i + 1).ToString, New Frequency(CLng((c - dBW / 2) * 1000000D), CLng((c + dBW / 2) * 1000000D)), typDir))
        Next
        ' Setting DialogResult closes the modal dialog and reports OK to the caller.
        DialogResult = DialogResult.OK
    End Sub
End Class
