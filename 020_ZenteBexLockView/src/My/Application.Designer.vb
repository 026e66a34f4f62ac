' LockView's start through My.Application (the project's Application.myapp settings were missing):
' frmLogin is the startup form (it opens frmMain and closes itself), SplashScreen the splash screen,
' and the program ends when its last form closes.
Namespace My
    Partial Friend Class MyApplication
        <Global.System.Diagnostics.DebuggerStepThrough()>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ZenteBex.LockView.frmLogin
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()>
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.ZenteBex.LockView.SplashScreen
        End Sub
    End Class
End Namespace
