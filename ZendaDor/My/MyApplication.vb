' Handles the application's lifecycle events. Startup runs the initialisation routine against the
' splash form and cancels the launch if that fails, and shutdown closes the initialisation again.
' A later launch passes its command line to the main form. Unhandled exceptions on the UI thread,
' and on any thread when no debugger is attached, go to one error dialog that can open a support
' message.
Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net

Namespace My
    Partial Class MyApplication
        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            ZendaDor.Initialisation.Initialisation.Close()
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' This is skipped under a debugger so exceptions still break there, instead of ending
            ' the process through AllUnhandledExceptions.
            If System.Diagnostics.Debugger.IsAttached = False Then
                AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf AllUnhandledExceptions
            End If

            'Should already be TLS 1.2 (v4.6), just in case
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12

            If e.Cancel = False Then
                ' If Startup returns False, the launch is cancelled and the main form is never
                ' created.
                e.Cancel = Not ZendaDor.Initialisation.Initialisation.Startup(CType(Me.SplashScreen, frmInitialize))
            End If
            ' Without this, a cancelled start would leave the splash form showing.
            If e.Cancel Then
                MyBase.HideSplashScreen()
            End If
        End Sub

        Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            ' One millisecond, so the splash stays up only as long as startup takes.
            Me.MinimumSplashScreenDisplayTime = 1
            Return MyBase.OnInitialize(commandLineArgs)
        End Function

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            frmMain.PerformCommandLineArguments(e.CommandLine)
        End Sub

        Private Sub AllUnhandledExceptions(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
            Dim ex As Exception = CType(e.ExceptionObject, Exception)
            HandleError(ex)
            ' The process exits with the exception's HRESULT as its exit code, since execution
            ' does not go on normally after this event.
            Environment.Exit(Runtime.InteropServices.Marshal.GetHRForException(ex))
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            HandleError(e.Exception)
            ' The application ends after the dialog, whichever button was chosen.
            e.ExitApplication = True
        End Sub

        Private Sub HandleError(ByVal ex As Exception)

            Dim msg As String = "ZendaDor has encountered an error that it has not been able to handle." + vbCrLf + vbCrLf
            msg += "Please contact support for help including as many details as you can as to how this error occurred."

            ' The report is built only when the dialog returns Button2; any other result just
            ' returns.
            If ZendaDor.Main.MessageBox(Nothing, "ApplicationEvents.UnhandledException", "Unhandled Error", frmMessage.enumMessage.typError, msg, frmMessage.enumButton.Button1, "Cancel", "Contact Support", "", "", False) = frmMessage.enumButton.Button2 Then
                Dim subj As String = "ZendaDor Unhandled Error"
                Dim body As String = "<Please include as many details as you can about how this error occurred here>" + vbCrLf + vbCrLf
                Dim msg1 As String = "(none)"
                If Not ex Is Nothing Then msg1 = ex.Message
                body += "Error Message: " + msg1 + vbCrLf
                body += "Source: " + ex.Source + vbCrLf
                Dim msg2 As String = "(none)"
                ' Falls back to (none) when there is no inner exception.
                If Not ex Is Nothing Then If Not ex.InnerException Is Nothing Then msg2 = ex.InnerException.Message
                body += "Inner Exception: " + msg2 + vbCrLf
                body += "Stack Trace: " + ex.StackTrace

                ZendaDor.Main.ContactSupport(subj, body)
            End If
        End Sub

    End Class
End Namespace
