' On load, loads Images\splash.bmp under the app path as the background, ignoring any failure, and
' shows the build version.
Imports ZenteBex.LockView.Helpers

Public NotInheritable Class SplashScreen

    Private Sub MyLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            MainLayoutPanel.BackgroundImage = Image.FromFile(GetAppPath() & "\Images\splash.bmp")
        Catch ex As Exception
        End Try

        Version.Text = EnvHelper.GetBuildVersion(True)
    End Sub

End Class
