''' <summary>
''' Base of the beam data objects' small entry dialogs: labelled fields in rows above OK and
''' Cancel, laid out in code.
''' </summary>
Public Class frmValueDialog
    Inherits Form

    ''' <summary>
    ''' Two columns, so each AddRow adds a label and its control as one row.
    ''' </summary>
    Private ReadOnly table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True, .Padding = New Padding(8)}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Font = New Font("Tahoma", 8.25!)
        ' Setting DialogResult on the buttons closes the form with that result when clicked, with
        ' no click handlers.
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        ' RightToLeft flow puts the first-added Cancel at the right edge, with OK to its left.
        buttons.Controls.AddRange({cancel, ok})
        AcceptButton = ok
        CancelButton = cancel
        Controls.Add(table)
        Controls.Add(buttons)
    End Sub

    Protected Function AddRow(Of T As Control)(ByVal strLabel As String, ByVal ctrl As T) As T
        table.Controls.Add(New Label With {.Text = strLabel, .AutoSize = True, .Anchor = AnchorStyles.Left})
        ctrl.Width = 180
        table.Controls.Add(ctrl)
        Return ctrl
    End Function

    ''' <summary>A numeric field from min to max with the given decimals.</summary>
    Protected Function AddNumber(ByVal strLabel As String, ByVal min As Decimal, ByVal max As Decimal, ByVal decimals As Integer, ByVal value As Single) As NumericUpDown
        ' The increment is one unit of the last decimal: decimals 2 gives 0.01, decimals 0 gives
        ' 1.
        Dim num As New NumericUpDown With {.Minimum = min, .Maximum = max, .DecimalPlaces = decimals, .Increment = CDec(Math.Pow(10, -decimals))}
        ' Clamped first because setting Value outside Minimum..Maximum throws; for min -100 and
        ' max 100, a start of 150 becomes 100.
        num.Value = Math.Max(min, Math.Min(max, CDec(value)))
        Return AddRow(strLabel, num)
    End Function
End Class
