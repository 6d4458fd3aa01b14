' Sets up the application model: Windows authentication, one running instance, visual styles,
' settings not saved on exit, and shutdown when the main form closes. It also names the main and
' splash forms the framework creates.
Namespace My
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThrough()>
        Sub New()
            MyBase.New(ApplicationServices.AuthenticationMode.Windows)
            ' A later launch raises StartupNextInstance in the running instance instead of
            ' starting a second process.
            MyBase.IsSingleInstance = True
            MyBase.EnableVisualStyles = True
            MyBase.SaveMySettingsOnExit = False
            MyBase.ShutDownStyle = ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub OnCreateMainForm()
            MyBase.MainForm = My.Forms.frmMain
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub OnCreateSplashScreen()
            MyBase.SplashScreen = My.Forms.frmInitialize
        End Sub

    End Class
End Namespace
