' A modal progress dialog that a caller opens through ShowDialog, handing it a
' CancellationTokenSource that the Cancel button or the Escape key cancels. Worker code reports
' progress through the Progress overloads. When called from another thread, these pass the call to
' the UI thread with Invoke. A percent of -1 switches the bar to marquee style, and any other
' value shows a continuous bar. The Image setter resizes the form and collapses the image panel
' when there is no image.
Imports System.Threading
Public Class frmProgress
    Public Enum enumMessage As Byte
        typError
        typExclamation
        typInformation
        typQuestion
        typWarning
        typCustom
        typNone
    End Enum

    ''' <summary>
    ''' Set by ShowDialog. If the caller passes Nothing, cancelling only disables the button.
    ''' </summary>
    Dim cs As System.Threading.CancellationTokenSource = Nothing

    Public Property Image As Image
        Get
            Return pic.Image
        End Get
        Set(value As Image)
            pic.Image = value

            ' With no image, the form's height is reduced by the image panel's height, read before
            ' the panel is collapsed. For example, a 60-pixel panel gives 150 instead of 210.
            If value Is Nothing Then
                Me.Height = 210 - Me.splitMain.Panel1.Height
            Else
                Me.Height = 210
            End If
            Me.splitMain.Panel1Collapsed = (value Is Nothing)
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
        End Set
    End Property
    Public Property ProgressMessage() As String
        Get
            Return lblProgress.Text
        End Get
        Set(ByVal value As String)
            lblProgress.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Shadows the base ShowDialog so the token source, title, icon and message are in place before
    ''' the form blocks as a modal dialog. ProgressMessage is cleared so text from an earlier run is
    ''' not shown.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal owner As Form, ByVal _cs As CancellationTokenSource, ByVal strTitle As String, ByVal typ As enumMessage, ByVal strMessage As String) As System.Windows.Forms.DialogResult
        cs = _cs
        Title = strTitle
        ' typCustom matches no case, so any image set earlier is kept.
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
        Message = strMessage
        ProgressMessage = ""

        Return MyBase.ShowDialog(owner)
    End Function
    Public Delegate Sub ProgressCallBack(ByVal intPercent As Integer, ByVal strMessage As String)
    ''' <summary>
    ''' Invoke is synchronous, so a worker thread waits until the bar and label have been updated.
    ''' </summary>
    Public Sub Progress(ByVal intPercent As Integer, ByVal strMessage As String)
        If Me.InvokeRequired Then
            Me.Invoke(New ProgressCallBack(AddressOf Progress), New Object() {intPercent, strMessage})
        Else
            If intPercent = -1 Then
                prog.Style = ctrlSmoothProgressBar.enumProgressStyle.Marquee
            Else
                prog.Style = ctrlSmoothProgressBar.enumProgressStyle.Continuous
                prog.Value = intPercent
                prog.Value = intPercent
            End If
            lblProgress.Text = strMessage
        End If
    End Sub
    ''' <summary>
    ''' Same as the two-argument overload, but the progress label text is left unchanged.
    ''' </summary>
    Public Sub Progress(ByVal intPercent As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Integer)(AddressOf Progress), New Object() {intPercent})
        Else
            If intPercent = -1 Then
                prog.Style = ctrlSmoothProgressBar.enumProgressStyle.Marquee
            Else
                prog.Style = ctrlSmoothProgressBar.enumProgressStyle.Continuous
                prog.Value = intPercent
                prog.Value = intPercent
            End If
        End If
    End Sub
    ''' <summary>
    ''' The button is disabled after the first cancel. Escape still calls this handler directly, and
    ''' a repeated Cancel on the token source has no further effect.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If cs IsNot Nothing Then
            cs.Cancel()
        End If
        btnCancel.Enabled = False
    End Sub
    Private Sub frmProgress_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape reuses the Cancel button's handler, so both paths cancel the same token source.
        If e.KeyCode = Keys.Escape Then
            btn_Click(btnCancel, Nothing)
        End If
    End Sub
End Class
