' Startup gate for LockView: AppLaunchOK reads command-line switches into global flags, configures
' the ADO library, checks registration and an optional BCP key, then compacts the Access database
' named by the machine DSN. Every failure path logs, calls EndCrypkey and returns False.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library.VB6Methods
Imports ZenteBex.lvSysParamUtil

Module modAppLaunch

    Public Function AppLaunchOK() As Boolean
        Dim bOK As Boolean : bOK = True
        Dim sBCPunlock As String
        ' Each switch is a substring test on the whole command line, so any argument containing
        ' "-j", "-k" or "-u" sets its flags. "-k" and "-u" also set ELREDOR.
        If InStr(1, Command, "-j") > 0 Then
            ELREDOR = True                            'set flag for special Elredor version
        End If
        If InStr(1, Command, "-k") > 0 Then
            ELREDOR = True : ELREDOR2 = True            'set flag for special Elredor icon version
        End If
        If InStr(1, Command, "-u") > 0 Then
            ELREDOR = True : ELREDOR2 = True            'set flag for special Elredor sw version upgrade in Transfer
            START_UPGRADE = True
        End If
        ADOConfig.LibraryKind = ADOLibraryKind.AccessDatabaseEngine
        ADOConfig.ODBCForceCursorClient = True      'needed for GetRecordCount in LAU
        Try

            ' Registration is checked before any other work, and a failure ends the launch here.
            If Not SwAuthorized(False) Then
                LogThisIDE("LockView is not registered; launch aborted.", "", True)
                EndCrypkey()
                AppLaunchOK = False : Exit Function
            End If

            ' An empty BCPunlock user value clears BCP_ONLY; a non-empty one must pass BCPKeyOK or
            ' the launch is aborted.
            sBCPunlock = clsSysParamUtil.GetUserValue("BCPunlock", "")
            If sBCPunlock <> "" Then
                If BCPKeyOK(sBCPunlock, True) Then BCP_ONLY = True Else LogThisIDE("BCP Key invalid; launch aborted.", "", True) : EndCrypkey() : AppLaunchOK = False : Exit Function
            Else
                BCP_ONLY = False
            End If

            If Not (bOK Or IsIDE()) Then System.Threading.Thread.Sleep(1000)

            If GetOption(1, 1) > 0 Then NARCID_ENABLED = True

            Dim sDBPath As String
            ' With no DSN, or a DSN lacking a DBQ path, compaction is skipped and the launch still
            ' succeeds.
            Dim sTmp As String : sTmp = clsSysParamUtil.GetMachineValue("DSN", "")
            If sTmp <> "" Then
                sDBPath = clsSysParamUtil.GetDSNRegValue(sTmp, "DBQ")
                If sDBPath <> "" Then CompactRepairAccessDB(sDBPath)
            End If
            AppLaunchOK = True : Exit Function

        Catch excep As System.Exception
            LogThisIDE("ERROR in Sub Main(): " & Err.Number & " " & Err.Description, "", True)
            EndCrypkey()
            AppLaunchOK = False : Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Compacts into a temporary copy first, so the original is untouched if CompactDatabase fails;
    ''' only then is the old backup deleted, the original renamed to the backup and the copy renamed
    ''' into place. Errors are logged, not raised.
    ''' </summary>
    Public Sub CompactRepairAccessDB(ByVal sDbFilePath As String)

        Dim sDBfileName As String, sDBfileNameTmp As String, sSDBfileNameBak As String

        On Error GoTo PROC_ERR

        '--------------------------------------------------------------------------------
        ' try to compact the Access database file specified in the registry
        '--------------------------------------------------------------------------------
        sDBfileName = sDbFilePath
        ' Strips through each backslash to leave the file name: C:\data\x.mdb gives x.mdb, so
        ' sPath is C:\data\ and the copies are tmpx.mdb and bakx.mdb there.
        Do While InStr(1, sDBfileName, "\") > 0
            sDBfileName = Right(sDBfileName, Len6(sDBfileName) - InStr(1, sDBfileName, "\"))
        Loop
        Dim sPath As String : sPath = Left(sDbFilePath, Len6(sDbFilePath) - Len6(sDBfileName))
        sDBfileNameTmp = sPath & "tmp" & sDBfileName
        sSDBfileNameBak = sPath & "bak" & sDBfileName
        KillFile(sDBfileNameTmp)
        dao_DBEngine_DefInstance.CompactDatabase(sDbFilePath, sDBfileNameTmp, , , ";pwd=" & Get_Password())
        DoEvents6()
        KillFile(sSDBfileNameBak)
        Rename(sDbFilePath, sSDBfileNameBak)
        Rename(sDBfileNameTmp, sDbFilePath)
        LogThisIDE("Compacted Access DB: " & sDbFilePath, "", True)

Proc_Exit:
        Exit Sub

PROC_ERR:
        LogThisIDE("ERROR Compacting Access DB: " & sDbFilePath & vbCrLf & Err.Number & " " & Err.Description, "", True)

    End Sub

    ''' <summary>
    ''' Errors, such as the file not existing, are ignored so a missing tmp or bak file does not
    ''' stop compaction.
    ''' </summary>
    Private Sub KillFile(ByVal sFilePath As String)
        On Error Resume Next
        Kill(sFilePath)
    End Sub

End Module
