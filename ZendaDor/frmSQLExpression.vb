Imports ZendaDor.SQL.Search

''' <summary>
''' Dialog of ctrlOutput: picks one output column (a table and field of the schema) and the name it
''' is shown under. Data holds the expression on OK.
''' </summary>
Public Class frmSQLExpression
    Inherits Form

    ''' <summary>
    ''' Holds the expression passed to Initialize. It is replaced by a new SQLExpression only when
    ''' OK passes its check, so on Cancel it still holds the one passed in.
    ''' </summary>
    Public Data As SQLExpression
    Private Schema As SQL.Schema
    ''' <summary>
    ''' Declared WithEvents so that a change of table refills cmbField through
    ''' cmbTable_SelectedIndexChanged.
    ''' </summary>
    Private WithEvents cmbTable As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 90, .Top = 12, .Width = 260}
    Private cmbField As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 90, .Top = 42, .Width = 260}
    Private txtName As New TextBox With {.Left = 90, .Top = 72, .Width = 260}
    Private WithEvents btnOK As New Button With {.Text = "OK", .Left = 194, .Top = 106, .Width = 75}
    ''' <summary>
    ''' Cancel closes the dialog through its DialogResult. OK has none, so the dialog closes only
    ''' when btnOK_Click sets one.
    ''' </summary>
    Private btnCancel As New Button With {.Text = "Cancel", .Left = 275, .Top = 106, .Width = 75, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Output Column"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(362, 140)
        Controls.Add(New Label With {.Text = "Table", .Left = 12, .Top = 15, .AutoSize = True})
        Controls.Add(New Label With {.Text = "Field", .Left = 12, .Top = 45, .AutoSize = True})
        Controls.Add(New Label With {.Text = "Name", .Left = 12, .Top = 75, .AutoSize = True})
        Controls.AddRange(New Control() {cmbTable, cmbField, txtName, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>obj is the expression edited, or Nothing for a new one.</summary>
    Public Sub Initialize(ByVal obj As SQLExpression, ByVal objSchema As SQL.Schema)
        Schema = objSchema
        Data = obj
        ' The tables are listed in sorted order. Schema is assigned just before, because the
        ' table-change handler reads it.
        cmbTable.Items.AddRange(Schema.TableList.OrderBy(Function(t) t).ToArray)
        If obj IsNot Nothing Then
            txtName.Text = obj.Name
            ' If the expression's value matches no table field of the schema, both lists stay
            ' unselected and only the name is filled in.
            Dim tf As SQL.Schema.TableField = Schema.FindTableField(obj.Value)
            If tf IsNot Nothing Then
                ' The table is selected first. That fires cmbTable_SelectedIndexChanged, which
                ' fills cmbField, so the field can then be found among its items.
                cmbTable.SelectedItem = tf.Table
                cmbField.SelectedItem = tf.Field
            End If
        End If
    End Sub

    Private Sub cmbTable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTable.SelectedIndexChanged
        cmbField.Items.Clear()
        ' Lists the field names of the chosen table, sorted. The old list is cleared first so that
        ' fields of an earlier table never linger.
        cmbField.Items.AddRange(Schema.FieldList(CStr(cmbTable.SelectedItem)).Select(Function(f) f.Field).OrderBy(Function(f) f).ToArray)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim tf As SQL.Schema.TableField = Nothing
        If cmbTable.SelectedItem IsNot Nothing AndAlso cmbField.SelectedItem IsNot Nothing Then tf = Schema.FindTableField(CStr(cmbTable.SelectedItem), CStr(cmbField.SelectedItem))
        ' Without both a table and a field that the schema can find, the dialog stays open and
        ' shows a message.
        If tf Is Nothing Then
            Main.MessageBox(Me, "frmSQLExpression.NoField", "No Field", frmMessage.enumMessage.typExclamation, "Please select a table and a field.", frmMessage.enumButton.Button1, "OK", "", "", "", False)
            Return
        End If
        ' A blank name falls back to the field's own name. For example, a name of only spaces
        ' trims to empty, so the field name is used.
        Data = New SQLExpression(If(txtName.Text.Trim = "", tf.Field, txtName.Text.Trim), tf.ToSQL, tf.Type)
        DialogResult = DialogResult.OK
    End Sub
End Class
