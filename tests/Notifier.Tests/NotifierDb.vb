''' <summary>
''' Points the Notifier at the SQL Server stand-in the way LockView's settings do: Config.ini holds
''' the DSN and its encoded password, the DSN's ODBC registry key its user and database (the schema
''' is the one stubs/SqlServer/setup.sh applies); the connection is opened by the Notifier's own ConnectToDSN.
''' </summary>
Public Class NotifierDb : Implements IDisposable
    Public Const Dsn As String = "LockView5-Main"
    Public Const OdbcCs As String = "DSN=LockView5-Main;UID=lockview;PWD=lockview;Database=LockView"
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "ntf" & Guid.NewGuid().ToString("N"))
    Private ReadOnly iniPath As String = GetIniFilePath()
    Private ReadOnly iniText As String

    Public Sub New()
        Directory.CreateDirectory(Folder)
        iniText = If(File.Exists(iniPath), File.ReadAllText(iniPath), Nothing)
        clsSysParamUtil.SetIni("DSN", Dsn)
        clsSysParamUtil.SetDatabasePassword(Dsn, New ZenteBex.lvCred.clsCrypt().encrypt_password("lockview"))
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\" & Dsn)
            k.SetValue("LastUser", "lockview")
            k.SetValue("Database", "LockView")
            k.SetValue("Server", "127.0.0.1,14330")
            k.SetValue("Trusted_Connection", "No")
        End Using
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")
            k.SetValue(Dsn, "SQL Server")
        End Using

        ADOConfig.LibraryKind = ADOLibraryKind.Microsoft
        modMain.TIMER_INTERVAL_MILLISECONDS = 5000
        Assert.True(SQLdbHandler.ConnectToDSN())
    End Sub

    Public Shared Sub Exec(sql As String, ParamArray args() As Object)
        Using cn As New OdbcConnection(OdbcCs), cmd As New OdbcCommand(sql, cn)
            For Each a In args
                cmd.Parameters.AddWithValue("p" & cmd.Parameters.Count, a)
            Next
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function Scalar(sql As String, ParamArray args() As Object) As Object
        Using cn As New OdbcConnection(OdbcCs), cmd As New OdbcCommand(sql, cn)
            For Each a In args
                cmd.Parameters.AddWithValue("p" & cmd.Parameters.Count, a)
            Next
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If iniText IsNot Nothing Then File.WriteAllText(iniPath, iniText)
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
