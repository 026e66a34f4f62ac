' Builds database connection strings from system parameters looked up by a DSN name read from the
' INI file, and formats dates for database text. GetOdbcConnString returns an ODBC string.
' SetConnectionString fills this module's ConnectionString and OrmGlobal.ConnectionString, so it
' must run before either is read; in testing mode it only copies the ORM string.
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvupdate.Models.ContextSQL

Module SqlDb
    Public ConnectionString As String = ""

    Function GetOdbcConnString() As String
        Dim pw As String = ""
        Dim DbConnStr As String
        ' Every later parameter lookup is keyed by this DSN, which defaults to an empty string.
        Dim DSN As String = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetIni("DSN", "")
        Try
            ' Any trust value other than YES, in any letter case, requires a stored password; a
            ' missing one throws.
            If (clsSysParamUtil.GetDatabaseTrust(DSN).ToUpper <> "YES") Then
                pw = clsSysParamUtil.GetDatabasePassword(DSN)
                If (pw <> "") Then
                    pw = modMain.decodeString(pw)
                Else
                    Throw New MissingMemberException("Missing database password for DSN: " + DSN)
                End If
            End If
            ' On a trusted DSN pw stays empty, so the string carries an empty PWD value.
            DbConnStr = "DSN=" + DSN + ";UID=" + clsSysParamUtil.GetDatabaseUser(DSN) _
                                 + ";PWD=" + pw + ";Database=" + clsSysParamUtil.GetDatabaseName(DSN)

        Catch ex As Exception
            Throw
        End Try
        Return DbConnStr
    End Function

    Sub SetConnectionString()
        If OrmGlobal.IsTesting Then
            ConnectionString = OrmGlobal.ConnectionString
        Else
            Dim pw As String = ""

            Dim DSN As String = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetIni("DSN", "")
            Dim user As String = clsSysParamUtil.GetDatabaseUser(DSN)
            Dim defaultCatalog As String = clsSysParamUtil.GetDatabaseName(DSN)
            If (ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseTrust(DSN).ToUpper <> "YES") Then
                pw = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabasePassword(DSN)
                If (pw <> "") Then
                    pw = decodeString(pw)
                Else
                    Throw New Exception("DB password is required")
                End If
            End If

            ConnectionString = String.Format("DSN={0};UID={1};PWD={2};Database={3}", DSN, user, pw, defaultCatalog)
            ' pw is non-empty only on the untrusted path, so this chooses a SQL login over
            ' integrated security.
            If (pw <> "") Then
                OrmGlobal.ConnectionString = String.Format("Server={0};Database={1};UID={2};PWD={3}", ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseServer(DSN), ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseName(DSN), user, pw)
            Else
                OrmGlobal.ConnectionString = String.Format("Server={0};Database={1};Integrated Security=True", ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseServer(DSN), ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseName(DSN))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Produces 24-hour, zero-padded text with date and time separated by a space.
    ''' </summary>
    Function DateToStringForDb(ByVal [date] As Date) As String
        Return [date].ToString("yyyyMMdd HH:mm:ss")

    End Function

End Module
