''' <summary>
''' The layout frmEditTransponder and frmAddTransponderSet share: a fixed dialog of labelled
''' fields in two columns above OK and Cancel, with an ErrorProvider for OK's checks.
''' </summary>
Public Class frmTransponderDialog
    Inherits Form

    Protected WithEvents btnOK As New Button With {.Text = "OK"}
    Protected btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
    Protected err As New ErrorProvider

    ''' <summary>Lays out the fields, each after its label, in the given order.</summary>
    Protected Sub LayoutFields(ByVal strTitle As String, ByVal fields As KeyValuePair(Of String, Control)())
        Text = strTitle
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Dim tbl As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Padding = New Padding(8)}
        For Each pair In fields
            tbl.Controls.Add(New Label With {.Text = pair.Key, .AutoSize = True, .Anchor = AnchorStyles.Left})
            tbl.Controls.Add(pair.Value)
        Next
        Dim pnl As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .Dock = DockStyle.Fill}
        pnl.Controls.AddRange(New Control() {btnCancel, btnOK})
        tbl.Controls.Add(New Label)
        tbl.Controls.Add(pnl)
        Controls.Add(tbl)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub
End Class
