' Builds ODBC connection settings for the DSN in the machine settings and opens the shared ADO
' connection db. GetOdbcConnString and ConnectToDSN both fetch a password only when the DSN's
' trust setting is not "YES", and both decode it through modMain.decodeString. ConnectToDSN
' replaces any existing connection and uses sLastConnStr so that a connection is logged only when
' its string changes. DateToStringForDb formats timestamps as database text.
Imports DorteTia.VB6Library
Imports DorteTia.LightODBC
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil

Module SQLdbHandler

    ''' <summary>
    ''' Holds the last connection string that opened. ConnectToDSN compares against it, so repeated
    ''' reconnects with unchanged settings are logged once.
    ''' </summary>
    Public sLastConnStr As String = ""

    Function GetOdbcConnString() As String

        Dim sPwd As String = ""
        Dim sDSN As String

        sDSN = GetMachineValue("DSN", "")

        ' UCase makes the trust check case-insensitive. A trusted DSN leaves sPwd empty, so the
        ' connection string carries an empty PWD.
        If UCase(ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseTrust(sDSN)) <> "YES" Then

            sPwd = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabasePassword(sDSN)
            If sPwd <> "" Then
                sPwd = modMain.decodeString(sPwd)
            Else
                Throw New System.MissingMemberException("Missing Database Password for DSN: " & sDSN)
            End If

        End If

        Try
            GetOdbcConnString = "DSN=" & sDSN _
                            & ";UID=" & ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseUser(sDSN) _
                            & ";PWD=" & sPwd _
                            & ";Database=" & ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseName(sDSN)
        Catch ex As Exception
            'handle error in calling function
            Throw
        End Try

    End Function

    Function ConnectToDSN() As Boolean

        Dim sDSN As String
        Dim sUID As String
        Dim sDBname As String
        Dim sPwd As String

        sDSN = GetMachineValue("DSN", "")
        sUID = GetDatabaseUser(sDSN)
        sDBname = GetDatabaseName(sDSN)

        sPwd = ""
        ' Errors while closing a stale connection are ignored so that a broken old connection
        ' cannot block a new one. After that, every error goes to L0.
        On Error Resume Next
        If Not db Is Nothing Then
            If db.State = ADOObjectStateEnum.adStateOpen Then
                db.Close()
            End If
            db = Nothing
        End If
        On Error GoTo L0

        db = New ADOConnection

        ' Keeps the connect wait under one timer tick. With the 5000 ms interval set at startup,
        ' 5000/1000*0.8 gives 4 seconds, and any interval above 37500 ms hits the 30-second cap.
        Dim iTimeout As Integer = (TIMER_INTERVAL_MILLISECONDS / 1000) * 0.8
        If iTimeout > 30 Then iTimeout = 30
        db.ConnectionTimeout = iTimeout

        If UCase(ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabaseTrust(sDSN)) <> "YES" Then

            sPwd = ZenteBex.lvSysParamUtil.clsSysParamUtil.GetDatabasePassword(sDSN)

            If sPwd <> "" Then
                sPwd = modMain.decodeString(sPwd)
            Else
                ' Raising here jumps to L0, so a missing password ends in cleanup and a False
                ' return instead of an exception.
                Err.Raise(1002, , "Db Password is Required")
            End If

        End If

        db.ConnectionString = String.Format("DSN={0};UID={1};PWD={2};Database={3}",
                                            sDSN,
                                            sUID,
                                            sPwd,
                                            sDBname)

        db.Open()

        If sLastConnStr <> db.ConnectionString Then 'don't log same error numerous times if problem persists
            sLastConnStr = db.ConnectionString
            LogThisIDE(" *** New DB Connection [DSN:DbName] " & sDSN & ":" & db.DefaultDatabase & " ***")
        End If

        Return True

L0:

        ' Drops a half-opened connection so that db is Nothing after a failure. The log shows only
        ' the password's length.
        If Not db Is Nothing Then
            If db.State = ADOObjectStateEnum.adStateOpen Then
                db.Close()
            End If
            db = Nothing
        End If

        LogThisIDE("ConnectToDSN: Error: " & Err.Number & ":" & Err.Description)
        LogThisIDE("ConnectionString: DSN=" & sDSN & _
            ";UID=" & sUID & _
            ";len(PWD)=" & Len6(sPwd) & _
            ";Database=" & sDBname)

        ConnectToDSN = False

    End Function

    Function DateToStringForDb(ByVal datIn As DateTime) As String

        ' Gives fixed-width text with a 24-hour clock and no fractional seconds, year first, so
        ' the text order matches date order.
        Return datIn.ToString("yyyyMMdd HH:mm:ss")

    End Function

End Module
