<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points 022 at the SQL Server stand-in (stubs/SqlServer on 127.0.0.1:14330) the way LockView's
''' settings do: Config.ini holds the DSN and its encoded password, the DSN's ODBC registry key the
''' user and database (LvUpdateTest, made here from the program's schema script).
''' Each test class empties the tables it fills before it runs; the tests run one at a time.
''' </summary>
Public Class LvuDb
    Public Const Dsn As String = "LockView5-Main"
    Public Const OdbcCs As String = "DSN=LockView5-Main;UID=lockview;PWD=lockview;Database=LvUpdateTest"
    Private Shared ready As Boolean

    Public Shared Sub Setup()
        If ready Then Return
        Try
            Using cn As New OdbcConnection(OdbcCs.Replace("LvUpdateTest", "LockView")), cmd As New OdbcCommand("CREATE DATABASE LvUpdateTest", cn)
                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As OdbcException
            ' already there
        End Try
        clsSysParamUtil.SetIni("DSN", Dsn)
        clsSysParamUtil.SetDatabasePassword(Dsn, New clsCrypt().encrypt_password("lockview"))
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\" & Dsn)
            k.SetValue("LastUser", "lockview")
            k.SetValue("Database", "LvUpdateTest")
            k.SetValue("Server", "127.0.0.1,14330")
            k.SetValue("Trusted_Connection", "No")
        End Using
        Using k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources")
            k.SetValue(Dsn, "SQL Server")
        End Using
        OrmGlobal.ConnectionString = "Server=127.0.0.1,14330;Database=LvUpdateTest;User ID=lockview;Password=lockview"
        Try
            Scalar("SELECT COUNT(*) FROM lsLocks")
        Catch ex As OdbcException
            ' A new database: the program's schema script (022 Schema/LockView.sql), batch by batch.
            Dim script = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LockView.sql"))
            For Each batch In Text.RegularExpressions.Regex.Split(script, "^GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
                If batch.Trim() <> "" Then Exec(batch)
            Next
        End Try
        ready = True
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
End Class
