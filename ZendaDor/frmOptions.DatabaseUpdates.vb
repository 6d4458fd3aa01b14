' Rebuilds four downloaded databases (SNL Sus., SNL Res. 40, UCS and Space-Track) from button
' clicks, and each handler follows the same path. A click disables its button, creates a
' CancellationTokenSource held in a form field and a Progress object, and runs the database's
' Update on a thread-pool thread, which writes into a fresh temp file. The temp file is copied
' over the live database path only after Update returns, so a failed or cancelled run leaves the
' existing file in place. Every outcome ends in a Finally block that disposes the token source and
' restores the controls unless blnClose is True.
Imports System.Threading
Imports ZendaDor.Database
Imports ZendaDor.ErrorHandling
Imports ZendaDor.FileOperations.FileOperations

Partial Public Class frmOptions
    Inherits frmDock
    Implements frmDockInterface

    ' Update the SNL Sus file
    Private Async Sub btnUpdateSNLSUS_Click(sender As Object, e As EventArgs) Handles btnUpdateSNLSUS.Click
        ' Disabling the button first stops a second click from starting a parallel run that would
        ' replace csSNLSUS while the first run still reads its token.
        btnUpdateSNLSUS.Enabled = False
        lblSNLSUSFinished.Visible = False
        ' A new source is created on every click and disposed and cleared in Finally, so a source
        ' is never reused after a finished run.
        csSNLSUS = New CancellationTokenSource

        ' Progress reporting
        Dim objSNLSUSProgress = New Progress(Of UpdateDatabaseProgress)
        ' Progress(Of T) captures the UI synchronization context when it is created here, so
        ' SNLSUS_ProgressChanged runs on the UI thread even though Update reports from a worker
        ' thread.
        AddHandler objSNLSUSProgress.ProgressChanged, AddressOf SNLSUS_ProgressChanged

        ' Update, and time it
        Dim datStart As Date = Now
        ' Update fills this temp file rather than the live database, which keeps the current file
        ' usable until the new one is complete.
        Dim fiTempFile = ConstructTempFileName("snlsus", "mdb")
        Try
            ' Task.Run moves the update off the UI thread, and Await resumes on the UI thread, so
            ' the control updates that follow run on the thread that owns the controls.
            Dim intRecords As Integer = Await Task.Run(Function() Main.DB_SNL_SUS.Update(fiTempFile, objSNLSUSProgress, csSNLSUS.Token))
            ' Overwrite is True, so an existing database at objPath is replaced; any exception
            ' from Update skips this line.
            fiTempFile.CopyTo(Main.DB_SNL_SUS.objPath.FullName, True)
            lblSNLSUSFinished.Visible = True
            ' Elapsed time comes from subtracting tick counts, and one tick is 100 nanoseconds; a
            ' 90-second run gives 900,000,000 ticks, which is a TimeSpan of 1 minute 30 seconds.
            lblSNLSUSFinished.Text = "Completed, records added: " & intRecords & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - datStart.Ticks))
            ' The button caption is chosen by whether the database file is present after the copy.
            If Main.DB_SNL_SUS.Exists Then
                btnUpdateSNLSUS.Text = "Update SNL Sus. Database"
            Else
                btnUpdateSNLSUS.Text = "Create SNL Sus. Database"
            End If

        Catch ex As HandledError
            ' Only the URLNotAvailable code offers the support button; for any other HandledError
            ' code, only its message is shown below.
            Select Case ex.intCode
                Case HandledError.ErrorType.URLNotAvailable
                    Dim strSupportSubject As String = "ZendaDor Support Request"
                    Dim strSupportBody As String = ex.strMessage & vbNewLine & "Data: " & ex.objData.ToString
                    ' The support request subject and body are kept with the support button in its
                    ' Tag as a two-string tuple.
                    btnSNLSUSSupport.Tag = New Tuple(Of String, String)(strSupportSubject, strSupportBody)
                    btnSNLSUSSupport.Visible = True
            End Select
            lblSNLSUSFinished.Visible = True
            lblSNLSUSFinished.Text = ex.strMessage
        Catch ex As OperationCanceledException
            ' When blnClose is True, no label is written for a cancellation.
            If Not blnClose Then
                ' Cancellation requested through csSNLSUS is reported as Cancelled; any other
                ' OperationCanceledException, such as one raised by a request that timed out, is
                ' reported as a network timeout.
                If csSNLSUS IsNot Nothing AndAlso csSNLSUS.IsCancellationRequested Then
                    lblSNLSUSFinished.Visible = True
                    lblSNLSUSFinished.Text = "Cancelled"
                Else
                    lblSNLSUSFinished.Visible = True
                    lblSNLSUSFinished.Text = "A request for data from the ITU website timed out. Please ensure your network is working correctly."
                End If
            End If
        Catch ex As Exception
            ' Any other failure shows the raw exception message; the copy was never reached, so
            ' the existing database file is unchanged.
            lblSNLSUSFinished.Visible = True
            lblSNLSUSFinished.Text = "Error: " & ex.Message
        Finally
            ' Detaches the handler added at the start, so this Progress object no longer calls
            ' back into the form.
            RemoveHandler objSNLSUSProgress.ProgressChanged, AddressOf SNLSUS_ProgressChanged
            If csSNLSUS IsNot Nothing Then
                ' Disposing the source and setting the field to Nothing leaves no live token
                ' source for this database until the next click.
                csSNLSUS.Dispose()
                csSNLSUS = Nothing
            End If
            ' ProgressStop runs even when blnClose is True, but the visibility and button resets
            ' below run only when it is False.
            progSNLSUS.ProgressStop()
            If Not blnClose Then
                lblSNLSUSProgress.Visible = False
                progSNLSUS.Visible = False
                btnUpdateSNLSUS.Enabled = True
                Validation_Browse()
            End If

        End Try
    End Sub

    ' Update the SNL Res. 40 file
    Private Async Sub btnUpdateSNLRes40_Click(sender As Object, e As EventArgs) Handles btnUpdateSNLRes40.Click
        btnUpdateSNLRes40.Enabled = False
        lblSNLRes40Finished.Visible = False
        ' Same pattern as the SNL Sus. handler, but with its own field, so the two updates can run
        ' side by side without sharing a token source.
        csSNLRes40 = New CancellationTokenSource

        ' Progress reporting
        Dim objSNLRes40Progress = New Progress(Of UpdateDatabaseProgress)
        AddHandler objSNLRes40Progress.ProgressChanged, AddressOf SNLRes40_ProgressChanged

        ' Update, and time it
        Dim datStart As Date = Now
        Dim fiTempFile = ConstructTempFileName("snlres40", "mdb")
        Try
            ' The lambda reads csSNLRes40.Token when it runs on the worker thread, not when the
            ' click handler builds it.
            Dim intRecords As Integer = Await Task.Run(Function() Main.DB_SNL_Res40.Update(fiTempFile, objSNLRes40Progress, csSNLRes40.Token))
            fiTempFile.CopyTo(Main.DB_SNL_Res40.objPath.FullName, True)
            lblSNLRes40Finished.Visible = True
            lblSNLRes40Finished.Text = "Completed, records added: " & intRecords & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - datStart.Ticks))
            If Main.DB_SNL_Res40.Exists Then
                btnUpdateSNLRes40.Text = "Update SNL Res. 40 Database"
            Else
                btnUpdateSNLRes40.Text = "Create SNL Res. 40 Database"
            End If
        Catch ex As HandledError
            ' As with SNL Sus., only URLNotAvailable produces a support request.
            Select Case ex.intCode
                Case HandledError.ErrorType.URLNotAvailable
                    Dim strSupportSubject As String = "ZendaDor Support Request"
                    Dim strSupportBody As String = ex.strMessage & vbNewLine & "Data: " & ex.objData.ToString
                    btnSNLRes40Support.Tag = New Tuple(Of String, String)(strSupportSubject, strSupportBody)
                    btnSNLRes40Support.Visible = True
            End Select
            lblSNLRes40Finished.Visible = True
            lblSNLRes40Finished.Text = ex.strMessage
        Catch ex As OperationCanceledException
            If Not blnClose Then
                ' A user-requested cancellation shows Cancelled; any other cancellation is
                ' reported as an ITU website timeout.
                If csSNLRes40 IsNot Nothing AndAlso csSNLRes40.IsCancellationRequested Then
                    lblSNLRes40Finished.Visible = True
                    lblSNLRes40Finished.Text = "Cancelled"
                Else
                    lblSNLRes40Finished.Visible = True
                    lblSNLRes40Finished.Text = "A request for data from the ITU website timed out. Please ensure your network is working correctly."
                End If
            End If
        Catch ex As Exception
            lblSNLRes40Finished.Visible = True
            lblSNLRes40Finished.Text = "Error: " & ex.Message
        Finally
            RemoveHandler objSNLRes40Progress.ProgressChanged, AddressOf SNLRes40_ProgressChanged
            If csSNLRes40 IsNot Nothing Then
                csSNLRes40.Dispose()
                csSNLRes40 = Nothing
            End If
            ' Cleanup mirrors the SNL Sus. handler: the progress bar is stopped always, and the
            ' controls are restored only when blnClose is False.
            progSNLRes40.ProgressStop()
            If Not blnClose Then
                lblSNLRes40Progress.Visible = False
                progSNLRes40.Visible = False
                btnUpdateSNLRes40.Enabled = True
                Validation_Browse()
            End If

        End Try
    End Sub

    ' Update the UCS file
    Private Async Sub btnUpdateUCS_Click(sender As Object, e As EventArgs) Handles btnUpdateUCS.Click
        btnUpdateUCS.Enabled = False
        lblUCSFinished.Visible = False
        csUCS = New CancellationTokenSource

        ' Progress reporting
        Dim objUCSProgress = New Progress(Of UpdateDatabaseProgress)
        AddHandler objUCSProgress.ProgressChanged, AddressOf UCS_ProgressChanged

        ' Update, and time it
        Dim datStart As Date = Now
        Dim fiTempFile = ConstructTempFileName("ucs", "mdb")
        Try
            ' Same background update as the SNL handlers, with csUCS supplying the token.
            Dim intRecords As Integer = Await Task.Run(Function() Main.DB_UCS.Update(fiTempFile, objUCSProgress, csUCS.Token))
            fiTempFile.CopyTo(Main.DB_UCS.objPath.FullName, True)
            ' Here the caption is set before the completion label is shown; both steps happen only
            ' after a successful copy.
            If Main.DB_UCS.Exists Then
                btnUpdateUCS.Text = "Update UCS Satellite Database"
            Else
                btnUpdateUCS.Text = "Create UCS Satellite Database"
            End If
            lblUCSFinished.Visible = True
            lblUCSFinished.Text = "Completed, records added: " & intRecords & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - datStart.Ticks))
        Catch ex As HandledError
            Select Case ex.intCode
                ' This handler matches the literal codes 1 and 2 rather than a named ErrorType,
                ' and either one shows the support button.
                Case 1, 2
                    Dim strSupportSubject As String = "ZendaDor Support Request"
                    Dim strSupportBody As String = ex.strMessage & vbNewLine & "Data: " & ex.objData.ToString
                    btnUCSSupport.Tag = New Tuple(Of String, String)(strSupportSubject, strSupportBody)
                    btnUCSSupport.Visible = True
            End Select
            lblUCSFinished.Visible = True
            lblUCSFinished.Text = ex.strMessage
        Catch ex As OperationCanceledException
            If Not blnClose Then
                ' A cancellation that did not come from csUCS is reported as a UCS website
                ' timeout.
                If csUCS IsNot Nothing AndAlso csUCS.IsCancellationRequested Then
                    lblUCSFinished.Visible = True
                    lblUCSFinished.Text = "Cancelled"
                Else
                    lblUCSFinished.Visible = True
                    lblUCSFinished.Text = "A request for data from the UCS website timed out. Please ensure your network is working correctly."
                End If
            End If
        Catch ex As Exception
            lblUCSFinished.Visible = True
            lblUCSFinished.Text = "Error: " & ex.Message
        Finally
            RemoveHandler objUCSProgress.ProgressChanged, AddressOf UCS_ProgressChanged
            If csUCS IsNot Nothing Then
                csUCS.Dispose()
                csUCS = Nothing
            End If
            ' Cleanup mirrors the other handlers, with the reset of controls skipped when blnClose
            ' is True.
            progUCS.ProgressStop()
            If Not blnClose Then
                lblUCSProgress.Visible = False
                progUCS.Visible = False
                btnUpdateUCS.Enabled = True
                Validation_Browse()
            End If
        End Try

    End Sub

    ' Update Space Track database stuff
    Private Async Sub btnUpdateSpaceTrack_Click(sender As Object, e As EventArgs) Handles btnUpdateSpaceTrack.Click
        btnUpdateSpaceTrack.Enabled = False
        lblSpaceTrackFinished.Visible = False
        csSpaceTrack = New CancellationTokenSource

        ' Progress reporting
        Dim objSpaceTrackProgress = New Progress(Of UpdateDatabaseProgress)
        AddHandler objSpaceTrackProgress.ProgressChanged, AddressOf SpaceTrack_ProgressChanged

        ' Update, and time it
        Dim datStart As Date = Now
        Dim fiTempFile = ConstructTempFileName("spacetrack", "mdb")
        Try
            ' Passing the token to Task.Run as well means a cancellation requested before the work
            ' starts leaves the task cancelled without Update being called, and that surfaces here
            ' as OperationCanceledException; the other three handlers pass the token only to
            ' Update.
            Dim intRecords As Integer = Await Task.Run(Function() Main.DB_SPACETRACK.Update(fiTempFile, objSpaceTrackProgress, csSpaceTrack.Token), csSpaceTrack.Token)
            fiTempFile.CopyTo(Main.DB_SPACETRACK.objPath.FullName, True)
            If Main.DB_SPACETRACK.Exists Then
                btnUpdateSpaceTrack.Text = "Update Space-Track Database"
            Else
                btnUpdateSpaceTrack.Text = "Create Space-Track Database"
            End If
            lblSpaceTrackFinished.Visible = True
            lblSpaceTrackFinished.Text = "Completed, records added: " & intRecords & ", time taken: " & TimeSpanToString(New TimeSpan(Now.Ticks - datStart.Ticks))
        Catch ex As HandledError
            Select Case ex.intCode
                ' As in the UCS handler, HandledError codes 1 and 2 show the support button, and
                ' other codes only show the message.
                Case 1, 2
                    Dim strSupportSubject As String = "ZendaDor Support Request"
                    Dim strSupportBody As String = ex.strMessage & vbNewLine & "Data: " & ex.objData.ToString
                    btnSpaceTrackSupport.Tag = New Tuple(Of String, String)(strSupportSubject, strSupportBody)
                    btnSpaceTrackSupport.Visible = True
            End Select
            lblSpaceTrackFinished.Visible = True
            lblSpaceTrackFinished.Text = ex.strMessage
        Catch ex As OperationCanceledException
            If Not blnClose Then
                ' A cancellation that did not come from csSpaceTrack is reported as a Space-Track
                ' website timeout.
                If csSpaceTrack IsNot Nothing AndAlso csSpaceTrack.IsCancellationRequested Then
                    lblSpaceTrackFinished.Visible = True
                    lblSpaceTrackFinished.Text = "Cancelled"
                Else
                    lblSpaceTrackFinished.Visible = True
                    lblSpaceTrackFinished.Text = "A request for data from the Space-Track website timed out. Please ensure your network is working correctly."
                End If
            End If
        Catch ex As Exception
            lblSpaceTrackFinished.Visible = True
            lblSpaceTrackFinished.Text = "Error: " & ex.Message
        Finally
            RemoveHandler objSpaceTrackProgress.ProgressChanged, AddressOf SpaceTrack_ProgressChanged
            If csSpaceTrack IsNot Nothing Then
                csSpaceTrack.Dispose()
                csSpaceTrack = Nothing
            End If
            ' Same cleanup order as the other three handlers, ending with Validation_Browse once
            ' the controls are re-enabled.
            progSpaceTrack.ProgressStop()
            If Not blnClose Then
                lblSpaceTrackProgress.Visible = False
                progSpaceTrack.Visible = False
                btnUpdateSpaceTrack.Enabled = True
                Validation_Browse()
            End If
        End Try
    End Sub

End Class
