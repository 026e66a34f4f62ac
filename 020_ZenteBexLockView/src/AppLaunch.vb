' Reads command-line switches into shared flags, points the data library at the SQL Server client,
' then checks registration before doing any other startup work. If registration passes, a
' non-empty BCPUnlock registry value that passes BcpKeyOk turns on BcpOnly, and GetOption(1, 1)
' above zero turns on NarcIdEnabled. The Access database behind the configured DSN is then
' compacted. AppLaunchOk is True only if every step completes; an unregistered copy or any
' exception is logged, EndCrypkey is called and False is returned.
Option Explicit On

Imports DorteTia.VB6Library

Module AppLaunch

Public Function AppLaunchOk() As Boolean
    Dim StartLic As Boolean = True

    ' InStr matches anywhere in the whole command line, so a switch also counts when it appears
    ' inside another argument. The checks stack: "-u" sets everything "-k" sets, and "-k" sets
    ' everything "-j" sets.
    If InStr(1, Command(), "-j") > 0 Then
        LsDisabled = True
    End If

    If InStr(1, Command(), "-k") > 0 Then
        LsDisabled = True
        LsNoConnect = True
    End If

    If InStr(1, Command(), "-u") > 0 Then
        LsDisabled = True
        LsNoConnect = True
        StartUpgrade = True
    End If

    ' adds database provider sql server
    DorteTia.LightODBC.ADOConfig.LibraryKind = DorteTia.LightODBC.ADOLibraryKind.SqlClient
    DorteTia.LightODBC.ADOConfig.ODBCForceCursorClient = True

    Try
        If Not SwAuthorized(False) Then
            Call LogThisIDE("LockView is not registered; launch aborted.", "", True, "ERROR")
            Call EndCrypkey()
            ' Leaving here keeps the function's default result of False.
            Exit Function
        End If

        'Enable BCP Only use
        Dim BcpAuthKey As String
        BcpAuthKey = lvSysParamUtil.clsSysParamUtil.GetRegistry("BCPUnlock", "")
        If BcpAuthKey <> "" Then
            If BcpKeyOk(BcpAuthKey, True) Then
                BcpOnly = True
            End If
        End If

        If Not (StartLic Or Debugger.IsAttached) Then

            System.Threading.Thread.Sleep(1000)

        End If

        If GetOption(1, 1) > 0 Then
            NarcIdEnabled = True
        End If

        Dim Dsn As String

        Dsn = lvSysParamUtil.clsSysParamUtil.GetIni("DSN", "")
        If Dsn <> "" Then
            ' The DSN name is swapped for the DBQ value stored for that DSN, and that value is
            ' passed on as the database file path.
            Dsn = lvSysParamUtil.clsSysParamUtil.GetDsnRegValue(Dsn, "DBQ")
            If Dsn <> "" Then
                'We can compact all DB's here, associated with target DSN's, at application
                'startup time.  We have no conflicts for database connections at this point
                Call CompactRepairAccessDB(Dsn)
            End If
        End If
        AppLaunchOk = True

    Catch ex As Exception
        LogThisIDE(ex)
        EndCrypkey()
    End Try
End Function

Public Sub CompactRepairAccessDB(path As String)
    Dim strShort As String
    Dim strTempName As String
    Dim strBakName As String

    On Error GoTo CompactFailure
    'keep only the file name
    strShort = path
    ' Each pass drops everything up to and including the first backslash, so "C:\data\lv.mdb"
    ' becomes "data\lv.mdb" and then "lv.mdb".
    While InStr(1, strShort, "\") > 0
        strShort = Right(strShort, Len6(strShort) - InStr(1, strShort, "\"))
    End While

    ' Both names sit in the original folder with a prefix, so "C:\data\lv.mdb" gives
    ' "C:\data\tmplv.mdb" and "C:\data\baklv.mdb".
    strTempName = Left(path, Len6(path) - Len6(strShort)) & "tmp" & strShort
    strBakName = Left(path, Len6(path) - Len6(strShort)) & "bak" & strShort
    ' Clears any leftover temp file so the compact target name is free.
    Call KillFile(strTempName)
    dao_DBEngine_DefInstance.CompactDatabase(path, strTempName, Type.Missing, Type.Missing, ";pwd=" & ZenteBex.LockView.GetPassword())
    Call DoEvents6()
    Call KillFile(strBakName)
    ' The renames run only after the compact succeeds. A compact error jumps to the handler first,
    ' so the original file keeps its name.
    Rename(path, strBakName)
    Rename(strTempName, path)
    Call LogThisIDE("Compacted Access DB: " & path, "", True, "INFO")
    Exit Sub
CompactFailure:
    Call LogThisIDE("Compacting Access DB: " & path & vbNewLine & Err().Number & " " & Err().Description, "", True, "ERROR")
End Sub

Private Sub KillFile(path As String)
    ' Errors are ignored, so a missing file is not a failure.
    On Error Resume Next
    Kill(path)
End Sub

End Module
