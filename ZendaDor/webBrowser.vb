Imports System.Windows.Forms
Imports System.IO
Imports System.Net

Public Class frmWebBrowser
    Inherits frmDock
    Implements frmDockInterface

    ''' <summary>
    ''' Kept serializable because it is returned by SaveData and handed back to Initialize.
    ''' </summary>
    <Serializable()> _
    Public Class InitObject
        Public URL As String = ""
        Public ShowToolBar As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal _URL As String)
            URL = _URL
        End Sub

        Public Sub New(ByVal _URL As String, ByVal blnShowToolBar As Boolean)
            URL = _URL
            ShowToolBar = blnShowToolBar
        End Sub
    End Class

    Private Const DEFAULT_WEBPAGE As String = "http://www.vendor-home.example"
    Private URL As String = DEFAULT_WEBPAGE
    Private DEFAULT_ICON As Icon
    Private WithEvents toolAddress As New ToolStripSpringTextBox
    Private objInit As InitObject
    Private ICON_PDF As Icon
    Private blnShowToolBar As Boolean

    ''' <summary>
    ''' Inserting at index 2 places the address box after Back and Forward and before the Go button.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Insert the address box into the second position of the form’s ToolStrip
        tool.Items.Insert(2, toolAddress)
    End Sub

    Public Sub Initialize(ByVal obj As Object) Implements frmDockInterface.Initialize
        APP_SETTINGS.LoadFormSettings(Me, Me.Name, False)
        If Not settingsForm Is Nothing Then
            settingsForm.LoadFormSettings(Me, "", False)
        End If

        ICON_PDF = IconExtraction.Routines.GetDefaultIcon(".pdf", IconExtraction.IconSize.SmallIcon, False, "")

        toolOpen.Image = FileOperations.FileOperations.ImageHTML
        ' Captured before any navigation replaces Me.Icon, so pages without a favicon get back the
        ' form's designer icon.
        DEFAULT_ICON = Me.Icon

        ' Anything other than an InitObject, including Nothing, opens the default page with the
        ' toolbar shown.
        If TypeOf (obj) Is InitObject Then
            objInit = obj
            ShowToolBar = objInit.ShowToolBar
            ' In Visual Basic a Nothing string also equals "", so a missing URL falls back to the
            ' default page too.
            If objInit.URL = "" Then
                URL = DEFAULT_WEBPAGE
            Else
                URL = objInit.URL
            End If
            browser.Navigate(URL)
        Else
            ShowToolBar = True
            browser.Navigate(DEFAULT_WEBPAGE)
        End If

        UpdateButtons()

        IsInitialized = True
    End Sub

    Public Function SaveData() As Object Implements frmDockInterface.SaveData
        ' Returns the object Initialize expects, so a restored window reopens its last page and
        ' toolbar state.
        Return New InitObject(URL, ShowToolBar)
    End Function

    Public Property ShowToolBar() As Boolean
        Get
            Return blnShowToolBar
        End Get
        Set(value As Boolean)
            blnShowToolBar = value
            ' The setter also hides or shows the strip, so the field and the visibility never
            ' differ.
            tool.Visible = value
        End Set
    End Property


    Public Sub UpdateLicence() Implements frmDockInterface.UpdateLicence
    End Sub

    Private Sub toolAddress_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles toolAddress.Enter
        toolAddress.SelectAll()
    End Sub

    Private Sub toolAddress_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles toolAddress.KeyDown
        ' If the Enter key is pressed, navigate to the URL
        If e.KeyCode = Keys.Enter Then
            browser.Navigate(toolAddress.Text)
        End If
    End Sub

    Private Sub tool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles toolBack.Click, toolForward.Click, toolNavigate.Click, toolRefresh.Click, toolHome.Click, toolOpen.Click
        ' All six buttons share this handler and are told apart by Name, so each Name must stay
        ' unique.
        Dim name As String = CType(sender, ToolStripButton).Name

        Select Case name
            Case toolBack.Name
                browser.GoBack()
            Case toolForward.Name
                browser.GoForward()
            Case toolNavigate.Name
                browser.Navigate(toolAddress.Text)
            Case toolRefresh.Name
                browser.Refresh()
            Case toolHome.Name
                browser.GoHome()
            Case toolOpen.Name
                ' Url is Nothing until a navigation has completed.
                If Not browser.Url Is Nothing Then
                    Process.Start(browser.Url.AbsoluteUri)
                End If
        End Select
    End Sub

    Private Sub browser_CanGoBackChanged(ByVal sender As Object, ByVal e As EventArgs) Handles browser.CanGoForwardChanged, browser.CanGoBackChanged
        UpdateButtons()
    End Sub

    Private Sub browser_DocumentTitleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles browser.DocumentTitleChanged
        ' If a document Is loaded, set the title of the form to the document title
        If browser.Document Is Nothing Then
            ' Without a document the tab shows the address instead.
            Me.Text = URL
        Else
            Me.Text = browser.Document.Title
        End If
    End Sub

    Private Async Sub browser_Navigated(ByVal sender As Object, ByVal e As WebBrowserNavigatedEventArgs) Handles browser.Navigated
        ' URL follows every completed navigation, including redirects, so SaveData stores the page
        ' actually shown.
        Dim objUrl As Uri = browser.Url
        URL = objUrl.ToString

        ' Show the actual navigated URL in the ToolStrip textbox
        toolAddress.Text = URL

        ' The favicon is fetched off the UI thread, so a slow host does not hold up the window.
        Dim image As Image = Await Task.Run(Function() GetFavIcon(objUrl))

        ' The form may have been closed, or have gone on to another page that sets its own icon,
        ' while the favicon was fetched.
        If IsDisposed OrElse Not objUrl.Equals(browser.Url) Then
            If Not image Is Nothing Then image.Dispose()
            Return
        End If

        If image Is Nothing Then
            Dim Extension As String = Path.GetExtension(URL).ToUpper

            Select Case Extension
                Case ".PDF"
                    Me.Icon = ICON_PDF
                Case Else
                    ' Use a default icon if no favicon is found
                    Me.Icon = DEFAULT_ICON
            End Select
        Else
            ' Use the favicon for the form
            Me.Icon = ResizeIcon(image, SystemInformation.SmallIconSize)
            image.Dispose()

            ' Make sure the form’s tab gets updated with the new icon
            DockPanel.Refresh()
        End If
    End Sub

    Private Sub UpdateButtons()
        ' Only enable GoBack And GoForward if the browser has history
        toolBack.Enabled = browser.CanGoBack
        toolForward.Enabled = browser.CanGoForward
    End Sub

    Private Function GetFavIcon(ByVal objUrl As Uri) As Image
        ' Create a new WebRequest to get the URL http(s)://host[:port]/favicon.ico
        Try
            Using response As WebResponse = WebRequest.Create(If(objUrl.Scheme = Uri.UriSchemeHttps, "https://", "http://") + objUrl.Authority + "/favicon.ico").GetResponse()
                Using stream As Stream = response.GetResponseStream()
                    Using img As Image = Image.FromStream(stream)
                        Return New Bitmap(img)
                    End Using
                End Using
            End Using
        Catch ex As WebException
            If Not ex.Response Is Nothing Then
                ex.Response.Close()
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function ResizeIcon(ByVal image As Image, ByVal iconSize As Size) As Icon
        Using bmp As New Bitmap(iconSize.Width, iconSize.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(image, New Rectangle(Point.Empty, iconSize))
            End Using

            Return Icon.FromHandle(bmp.GetHicon())
        End Using
    End Function
End Class

''' <summary>
''' A text box that stretches to fill whatever width the other strip items leave.
''' </summary>
Public Class ToolStripSpringTextBox
    Inherits ToolStripTextBox
    Public Overrides Function GetPreferredSize(ByVal constrainingSize As Size) As Size

        ' Use the default size if the text box Is on the overflow menu
        ' Or if the ToolStrip Is vertical.
        If Me.IsOnOverflow Or Me.Owner.Orientation = Orientation.Vertical Then
            Return Me.DefaultSize
        End If

        ' Declare a variable to store the total available width as 
        ' it would appear If the overflow button Is Not shown.
        Dim width As Integer = Me.Owner.DisplayRectangle.Width

        If Me.Owner.OverflowButton.Visible Then
            ' Subtract the width of the overflow button if it Is displayed. 
            width = width - Me.Owner.OverflowButton.Width - Me.Owner.OverflowButton.Margin.Horizontal
        End If

        ' Declare a variable to maintain a count of ToolStripSpringTextBox 
        ' items currently displayed in the owning ToolStrip. 
        Dim springBoxCount As Integer = 0

        ' Example: 600 pixels available, 200 taken by other items and margins, and one spring box
        ' with a 2 pixel margin gives 398.
        For Each item As ToolStripItem In Me.Owner.Items
            ' Ignore items on the overflow menu.
            If item.IsOnOverflow Then Continue For

            If TypeOf item Is ToolStripSpringTextBox Then
                ' For ToolStripSpringTextBox items, increment the count and 
                ' subtract the margin width from the total available width.
                springBoxCount += 1
                ' Spring boxes count only their margins, since their own width is what is being
                ' computed.
                width -= item.Margin.Horizontal
            Else
                ' For all other items, subtract the full width from the total
                ' available width.
                width = width - item.Width - item.Margin.Horizontal
            End If
        Next

        ' If there are multiple ToolStripSpringTextBox items in the owning
        ' ToolStrip, divide the total available width between them. 
        If springBoxCount > 1 Then width = CInt(width / springBoxCount)

        ' If the available width Is less than the default width, use the
        ' default width, forcing one or more items onto the overflow menu.
        If width < Me.DefaultSize.Width Then width = Me.DefaultSize.Width

        ' Retrieve the preferred size from the base class, but change the
        ' width to the calculated width. 
        Dim size As Size = MyBase.GetPreferredSize(constrainingSize)
        ' Only the width is replaced; the height still comes from the base class.
        size.Width = width

        Return size
    End Function

End Class
