''' <summary>
''' Asks for the value of each "?" (prompt) criterion of a search before it runs, one criterion at a time.
''' Data is the search with the values filled in; a value is checked as the search editor checks it.
''' </summary>
Public Class frmSearchPrompt
    Inherits Form

    Private ReadOnly lbl As New Label With {.AutoSize = False, .Dock = DockStyle.Top, .Height = 40, .Padding = New Padding(6)}
    Private ReadOnly txt As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly err As New ErrorProvider
    Private ReadOnly btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Right, .Width = 80}
    Private ReadOnly btnCancel As New Button With {.Text = "Cancel", .Dock = DockStyle.Right, .Width = 80, .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' The criterion whose value is being asked for. It is Nothing once FindPrompt finds no more,
    ''' and btnOK_Click uses that to close the dialog.
    ''' </summary>
    Private objCriteria As SQL.Search.SQLCriteria

    Public Property Data As SQL.Search

    Public Sub New()
        Text = "Search Prompt"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(360, 100)
        Dim pnl As New Panel With {.Dock = DockStyle.Bottom, .Height = 30, .Padding = New Padding(4)}
        pnl.Controls.AddRange({btnOK, btnCancel})
        Controls.AddRange({txt, lbl, pnl})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ' Wired by hand because btnOK is not declared WithEvents.
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    Public Sub Initialize(ByVal objSearch As SQL.Search)
        ' Values go into a clone, so the search passed in stays untouched when the dialog is
        ' cancelled.
        Data = objSearch.Clone
        ShowNextPrompt()
    End Sub

    Private Sub ShowNextPrompt()
        objCriteria = Data.FindPrompt
        If objCriteria IsNot Nothing Then
            ' The label shows the expression name, the operator text and a colon, and the box is
            ' emptied for the new value.
            lbl.Text = objCriteria.ExpressionA.Name & " " & SQL.Search.SQLCriteria.OperatorToString(objCriteria.typOperator) & ":"
            txt.Text = ""
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        Dim strError As String = ""
        ' A throwaway criterion built from the typed text checks the value, and only its
        ' ExpressionB is kept. A non-empty strError keeps the same prompt open with the error
        ' shown.
        Dim objNew As New SQL.Search.SQLCriteria(objCriteria.ExpressionA, objCriteria.typOperator, txt.Text, strError, False)
        If strError <> "" Then
            err.SetError(txt, strError)
            Exit Sub
        End If
        err.SetError(txt, "")
        objCriteria.ExpressionB = objNew.ExpressionB
        ShowNextPrompt()
        ' With no prompt left, the dialog closes with OK.
        If objCriteria Is Nothing Then DialogResult = DialogResult.OK
    End Sub
End Class
