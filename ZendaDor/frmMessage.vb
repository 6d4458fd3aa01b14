''' <summary>
''' A modal message box that shows a title, an optional icon, word-wrapped text, up to three buttons
''' with caller-given captions and an optional check box, then reports which button closed it.
''' ShowDialog fills the properties and picks a system icon from the message type. It sets Message
''' last, because setting Message triggers resizing that reads the buttons, the check text and
''' whether the icon pane is collapsed. It then blocks in the base ShowDialog. The click handler
''' stores the pressed button in _result, which is returned afterwards, and the Shown handler
''' focuses the default button.
''' </summary>
Public Class frmMessage
    Public Enum enumMessage As Byte
        typError = 0
        typExclamation = 1
        typInformation = 2
        typQuestion = 3
        typWarning = 4
        typCustom = 5
        ''' <summary>
        ''' Without an explicit value this member follows typCustom, so it is 6.
        ''' </summary>
        typNone
    End Enum
    Public Enum enumButton As Byte
        None
        Button1
        Button2
        Button3
    End Enum
    ''' <summary>
    ''' Reset to None before each showing, so a dialog closed without pressing a button (for example
    ''' from the title bar) reports None.
    ''' </summary>
    Private _result As enumButton = enumButton.None

#Region "Properties"
    Public ReadOnly Property Result() As enumButton
        Get
            Return _result
        End Get
    End Property
    Public Property Button1() As String
        Get
            Return btn1.Text
        End Get
        Set(ByVal value As String)
            btn1.Text = value
            ' An empty caption hides the button, so callers pass "" for buttons they do not want.
            btn1.Visible = (value <> "")
        End Set
    End Property
    Public Property Button2() As String
        Get
            Return btn2.Text
        End Get
        Set(ByVal value As String)
            btn2.Text = value
            btn2.Visible = (value <> "")
        End Set
    End Property
    Public Property Button3() As String
        Get
            Return btn3.Text
        End Get
        Set(ByVal value As String)
            btn3.Text = value
            btn3.Visible = (value <> "")
        End Set
    End Property
    Public Property CheckText() As String
        Get
            Return chk.Text
        End Get
        Set(ByVal value As String)
            chk.Text = value
            ' The whole check panel is hidden when the caption is empty, and the height
            ' calculation then leaves out pnlCheck.Height.
            pnlCheck.Visible = (value <> "")
        End Set
    End Property
    Public Property [Checked]() As Boolean
        Get
            Return chk.Checked
        End Get
        Set(ByVal value As Boolean)
            chk.Checked = value
        End Set
    End Property
    Public Property Image() As Image
        Get
            Return pic.Image
        End Get
        Set(ByVal value As Image)
            pic.Image = value
            ' With no image, the icon pane collapses, which gives its width to the label when the
            ' label's maximum width is worked out.
            splitMain.Panel1Collapsed = (value Is Nothing)
        End Set
    End Property
    Public Property Title() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return lbl.Text
        End Get
        Set(ByVal value As String)
            lbl.Text = value
            ' The form is resized every time the text is set.
            UpdateControlSize()
        End Set
    End Property
    Private _DefaultButton As enumButton
    Public Property DefaultButton As enumButton
        Get
            Return _DefaultButton
        End Get
        Set(value As enumButton)
            _DefaultButton = value
        End Set
    End Property

#End Region

#Region "Methods"
    Public Overloads Function ShowDialog(ByVal owner As Form, ByVal strTitle As String, ByVal typ As enumMessage, ByVal strMessage As String, ByVal btn1 As String, Optional ByVal btn2 As String = "", Optional ByVal btn3 As String = "", Optional ByVal strCheckBox As String = "", Optional ByVal blnChecked As Boolean = False, Optional ByVal _defaultButton As enumButton = enumButton.Button1) As enumButton
        Me.Title = strTitle
        Me.Button1 = btn1
        Me.Button2 = btn2
        Me.Button3 = btn3
        Me.CheckText = strCheckBox
        Me.Checked = blnChecked
        Me.DefaultButton = _defaultButton

        ' typCustom and any value without a case leave Image unchanged, so a caller can assign
        ' Image before calling.
        Select Case typ
            Case enumMessage.typError
                Image = System.Drawing.SystemIcons.Error.ToBitmap()
            Case enumMessage.typExclamation
                Image = System.Drawing.SystemIcons.Exclamation.ToBitmap()
            Case enumMessage.typInformation
                Image = System.Drawing.SystemIcons.Information.ToBitmap()
            Case enumMessage.typQuestion
                Image = System.Drawing.SystemIcons.Question.ToBitmap()
            Case enumMessage.typWarning
                Image = System.Drawing.SystemIcons.Warning.ToBitmap()
            Case enumMessage.typNone
                Image = Nothing
        End Select

        Me.Message = strMessage

        _result = enumButton.None
        ' Blocks until a button click sets DialogResult or the form is closed.
        MyBase.ShowDialog(owner)

        Return Result
    End Function
    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1.Click, btn2.Click, btn3.Click
        ' One handler serves all three buttons, so the sender is identified by its control Name.
        Select Case CType(sender, Button).Name
            Case btn1.Name
                _result = enumButton.Button1
            Case btn2.Name
                _result = enumButton.Button2
            Case btn3.Name
                _result = enumButton.Button3
        End Select

        ' Setting DialogResult on a modal form closes it and lets ShowDialog return.
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub SetFocus(ByVal btn As enumButton)
        ' None, or any unlisted value, focuses nothing.
        Select Case btn
            Case enumButton.Button1
                btn1.Focus()
            Case enumButton.Button2
                btn2.Focus()
            Case enumButton.Button3
                btn3.Focus()
        End Select
    End Sub
    Private Sub UpdateControlSize()
        Dim buttonsWidth As Integer = btn1.Width + btn2.Width + btn3.Width 'width
        Dim buttonsMargin As Integer = 5
        ' All three widths count even for hidden buttons. For example, 75-pixel buttons with btn1
        ' at X = 10 give 225 + 5 × 10 = 275.
        Dim buttonsTotalWidth As Integer = buttonsWidth + buttonsMargin * btn1.Location.X 'computed width

        'calculate maximum width (for message label)
        Dim max As Integer = 500

        Dim size As SizeF
        Using g As Graphics = lbl.CreateGraphics()
            size = g.MeasureString(lbl.Text, lbl.Font)
        End Using

        'resize form width
        Me.Width = CInt(Math.Min(Math.Max(buttonsTotalWidth, size.Width), max))
        ' The form width is the larger of the button estimate and the unwrapped text width, capped
        ' at 500. For example, 800-pixel text gives 500 and 100-pixel text gives 275. The label
        ' may use the client width minus the icon pane and a margin on each side, and a height of
        ' 0 leaves its height unlimited.
        lbl.MaximumSize = New Drawing.Size(Me.ClientSize.Width - If(splitMain.Panel1Collapsed, 0, splitMain.SplitterDistance + splitMain.SplitterWidth) - 2 * lbl.Location.X, 0)
        ' Mono's Label does not wrap to MaximumSize when it sizes itself, so it is sized to the wrapped text here (unanchored, so the height change below keeps it).
        lbl.AutoSize = False : lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Left : lbl.Size = TextRenderer.MeasureText(lbl.Text, lbl.Font, New Drawing.Size(lbl.MaximumSize.Width, 0), TextFormatFlags.WordBreak)

        'resize form height
        Dim newHeight As Integer
        If CheckText = "" Then
            ' The target client height has a floor of 125. Changing Height by the difference from
            ' ClientSize keeps the border and title bar out of the sum. For example, 0 + 2 × 12 +
            ' 40 + 40 = 104 is raised to 125.
            newHeight = Math.Max(125, splitMain.Location.Y + 2 * lbl.Location.Y + lbl.Height + pnlBottom.Height)
            Me.Height += newHeight - Me.ClientSize.Height
        Else
            ' This matches the branch above plus room for the visible check panel.
            newHeight = Math.Max(125, splitMain.Location.Y + 2 * lbl.Location.Y + lbl.Height + pnlCheck.Height + pnlBottom.Height)
            Me.Height += newHeight - Me.ClientSize.Height
        End If
    End Sub
#End Region

#Region "Form events"
    Private Sub frmMessage_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Done on Shown because WinForms controls take focus only once the form is visible.
        SetFocus(DefaultButton)
    End Sub
#End Region

End Class
