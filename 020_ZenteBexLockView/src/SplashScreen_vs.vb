' On load, paints the splash panel from Images\splash.bmp under the app path, silently skipping
' load failures, and sets the version label.
Partial Public NotInheritable Class SplashScreen_vs

    Private Sub SplashScreen_vs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            MainLayoutPanel.BackgroundImage = Image.FromFile(GetAppPath() & "\Images\splash.bmp")
        Catch ex As Exception

        End Try
        Version.Text = "5.6.0 Pro"
    End Sub

End Class
