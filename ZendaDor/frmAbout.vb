Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblVersion.Text = "Version " & VersionToString()
        lblCopyright.Text = My.Application.Info.Copyright

    End Sub

    Private Sub frmAbout_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick

        Me.Close()

    End Sub

    Private Sub lblLicenceLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLicenceLink.LinkClicked

        Me.Close()

        Dim sLink As String = ""
        ' A local copy of the notice is used if it exists; the web address is only the fallback.
        Dim licence As New System.IO.FileInfo(System.IO.Path.Combine(PATH_SYSTEM.FullName, "Third-Party Software Notices.pdf"))
        If licence.Exists Then
            sLink = licence.FullName
        Else
            sLink = "http://www.vendor.example/Third-Party Software Notices.pdf"
        End If

        ' If the owner is not frmMain, or there is no owner, the target opens through
        ' Main.OpenFile.
        If TypeOf Me.Owner Is frmMain Then
            OpenLink(DirectCast(Me.Owner, frmMain).dockPanel, sLink)
        Else
            Main.OpenFile(sLink)
        End If

    End Sub

    Private Sub lblLicenceITULink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLicenceITULink.LinkClicked

        Me.Close()

        Dim sLink As String = ""
        ' This follows the same local-then-web choice as the licence link.
        Dim licence As New System.IO.FileInfo(System.IO.Path.Combine(PATH_SYSTEM.FullName, "ITU Copyright Notice.pdf"))
        If licence.Exists Then
            sLink = licence.FullName
        Else
            sLink = "http://www.vendor.example/ITU Copyright Notice.pdf"
        End If

        If TypeOf Me.Owner Is frmMain Then
            OpenLink(DirectCast(Me.Owner, frmMain).dockPanel, sLink)
        Else
            Main.OpenFile(sLink)
        End If

    End Sub

    Private Sub lnkLabelSummary_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLabelSummary.LinkClicked
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim summary As List(Of String) = Locking.SystemSummary()
            Dim summaryTxt As System.IO.FileInfo = FileOperations.ConstructOutputFileName("System Summary", "txt", True, Nothing)
            ' The summary lines are joined with CRLF, so the file has no trailing newline.
            Using summaryW As New System.IO.StreamWriter(summaryTxt.FullName)
                summaryW.Write(Join(summary.ToArray, vbCrLf))
            End Using

            Main.OpenFile(summaryTxt.FullName)

        Finally
            Me.Cursor = Cursors.Default
            Me.Close()
        End Try
    End Sub

End Class
