' Builds SQL insert and update fragments, takes and releases a database update lock through
' lvupdate.clsUpdate, and opens an ODBC connection for a named DSN. Each AddColValForInsertUpdate
' overload formats one value by its type and passes it to FinishAddColVal, which appends to the
' caller's ByRef strings; callers start with empty strings and call once per column. GetDbLock
' retries and shows a progress bar, and DropDbLock releases the lock under the same owner.
' ConnectToDSN reads retry settings, closes any open connection, then branches on the DSN's driver
' type; for SQL Server it also sets ORMGlobal.ConnectionString.
Imports DorteTia.LightODBC
Imports DorteTia.VB6Library.VB6Methods

Module SQLdbHandler
    Public Const ODBC_INI_KEY As String = "SOFTWARE\ODBC\ODBC.INI"
    Public Enum DBTYPE
        SqlServer = 0
        Access = 1
    End Enum
    Public dtTimeOfDbLock As Date
    Public TIMEFUNCTION As String = ""
    Public UNAMBIG_DB_DATEFORMAT As String = ""
    Public sqlRetryWait As Integer = 199
    Public sqlMaxRetries As Integer = 10
    ''' <summary>
    ''' In insert mode this builds two parallel comma lists, columns in sSqlColsVals and values in
    ''' sSqlVals. In update mode it builds col=val pairs in sSqlColsVals alone and leaves sSqlVals
    ''' untouched. Example: adding Name 'Bo' then Age 5 gives "Name,Age" and "'Bo',5" for insert, or
    ''' "Name='Bo',Age=5" for update.
    ''' </summary>
    Private Sub FinishAddColVal(sColName As String, sFormattedColVal As String, bInsert As Boolean, ByRef sSqlColsVals As String, ByRef sSqlVals As String)
        If bInsert Then
            If sSqlColsVals = "" Then
                sSqlColsVals = sColName
            Else
                sSqlColsVals = sSqlColsVals & "," & sColName
            End If
            If sSqlVals = "" Then
                sSqlVals = sFormattedColVal
            Else
                sSqlVals = sSqlVals & "," & sFormattedColVal
            End If
        Else
            If sSqlColsVals = "" Then
                sSqlColsVals = sColName & "=" & sFormattedColVal
            Else
                sSqlColsVals = sSqlColsVals & "," & sColName & "=" & sFormattedColVal
            End If
        End If
    End Sub
    ''' <summary>
    ''' Long values are written unquoted.
    ''' </summary>
    Public Sub AddColValForInsertUpdate(sColName As String, lColVal As Long, bInsert As Boolean, ByRef sSqlColsVals As String, ByRef sSqlVals As String)
        FinishAddColVal(sColName, CStr(lColVal), bInsert, sSqlColsVals, sSqlVals)
    End Sub
    ''' <summary>
    ''' Access, or a forced Access format, gets the bare True/False text from CStr; any other
    ''' database gets it wrapped in quotes, for example 'True'.
    ''' </summary>
    Public Sub AddColValForInsertUpdate(sColName As String, bColVal As Boolean, bInsert As Boolean, ByRef sSqlColsVals As String, ByRef sSqlVals As String, Optional bForceAccessFormat As Boolean = False)
        Dim sFormattedColVal As String = ""
        If bForceAccessFormat Then
            sFormattedColVal = CStr(bColVal)
        Else
            If bIsAccessDb Then
                sFormattedColVal = CStr(bColVal)
            Else
                sFormattedColVal = "'" & CStr(bColVal) & "'"
            End If
        End If
        FinishAddColVal(sColName, sFormattedColVal, bInsert, sSqlColsVals, sSqlVals)
    End Sub
    Public Sub AddColValForInsertUpdate(sColName As String, datColVal As Date, bInsert As Boolean, ByRef sSqlColsVals As String, ByRef sSqlVals As String, Optional bTargetIsNotMainDb As Boolean = False)
        ' A target other than the main database gets a fixed year-first pattern. The main database
        ' uses DateToStringForDb, which follows UNAMBIG_DB_DATEFORMAT.
        If bTargetIsNotMainDb Then
            FinishAddColVal(sColName, "'" & datColVal.ToString("yyyy-MM-dd HH:mm:ss") & "'", bInsert, sSqlColsVals, sSqlVals)
        Else
            FinishAddColVal(sColName, "'" & DateToStringForDb(datColVal) & "'", bInsert, sSqlColsVals, sSqlVals)
        End If
    End Sub
    Public Sub AddColValForInsertUpdate(sColName As String, sColVal As String, bInsert As Boolean, ByRef sSqlColsVals As String, ByRef sSqlVals As String)
        ' Embedded single quotes are doubled so the literal stays closed, for example O'Neil
        ' becomes 'O''Neil'.
        FinishAddColVal(sColName, "'" & Replace(sColVal, "'", "''") & "'", bInsert, sSqlColsVals, sSqlVals)
    End Sub
    Public Sub RefreshDbLock()
        Dim u As New lvupdate.clsUpdate
        u.RefreshDbLock(lvupdate.DBLOwner.LUPD_LOCKVIEW)
    End Sub

    ''' <summary>
    ''' Makes one attempt, then up to iWait (3) more, so there are at most four calls with no delay
    ''' between them. Returns False on denial or on any exception, and shows a message box only when
    ''' bAnnounceFail is set.
    ''' </summary>
    Public Function GetDbLock(Optional ByVal sLSN As String = "", Optional ByVal bAnnounceFail As Boolean = True) As Boolean
        Dim iCount As Short = 0, iWait As Short = 3
        Dim bRet As Boolean
        Dim u As New lvupdate.clsUpdate
        Dim bCursorState As Boolean = Application.UseWaitCursor
        Try
            Application.UseWaitCursor = True
            InitPBar(iWait, "Seeking Database Update Rights...")
            bRet = u.GetDbLock(lvupdate.DBLOwner.LUPD_LOCKVIEW, sLSN)
            ' Stops on the first success or after the third retry. The progress bar advances once
            ' per retry.
            Do Until bRet Or iCount >= iWait
                bRet = u.GetDbLock(lvupdate.DBLOwner.LUPD_LOCKVIEW, sLSN)
                iCount += 1
                SetPBar(iCount)
            Loop
            ClosePBar()
            If bRet Then
                XLog("Success- GetDbLock for LSN: " & sLSN)
            Else
                If bAnnounceFail Then MsgBox6("The database is currently locked against updates.", , "Please Try Again Later")
                XLog("Denied - GetDbLock on LSN: " & sLSN)
            End If
            GetDbLock = bRet
        Catch ex As Exception
            LogThisIDE("Error in GetDbLock: " & ex.Message)
            If bAnnounceFail Then MsgBox6("An error occurred while obtaining a Database lock.", , "Please Try Again Later")
            GetDbLock = False
        Finally
            u = Nothing
            ' Puts back the wait-cursor state saved on entry rather than always clearing it.
            If bCursorState Then Application.UseWaitCursor = True Else Application.UseWaitCursor = False
        End Try
    End Function
    ''' <summary>
    ''' Releases the lock under the LockView owner and logs without checking the outcome.
    ''' </summary>
    Public Sub DropDbLock(Optional ByVal sLSN As String = "")
        Dim u As New lvupdate.clsUpdate
        u.DropDbLock(lvupdate.DBLOwner.LUPD_LOCKVIEW, sLSN)
        XLog("Dropped DbLock on " & sLSN & " held by Lockview...")
    End Sub
    ''' <summary>
    ''' Returns True only after connDB is open and its command timeout is set. Any failure shows a
    ''' message box, logs the error and returns False. The wait cursor is always cleared at the end,
    ''' whatever its state on entry.
    ''' </summary>
    Public Function ConnectToDSN(sConnDSN As String, ByRef connDB As ADOConnection) As Boolean
        Dim sUid As String = "", sPw As String = "", sDbType As String = ""
        Dim sConnStr As String = ""
        Try
            Application.UseWaitCursor = True
            ' Per-machine settings replace the module defaults on every connect. A non-numeric
            ' value makes CInt throw; the first Try logs this and goes on to the connection
            ' attempt.
            sqlRetryWait = CInt(lvSysParamUtil.clsSysParamUtil.GetMachineValue("SqlRetryWait", "199"))
            sqlMaxRetries = CInt(lvSysParamUtil.clsSysParamUtil.GetMachineValue("SqlMaxRetries", "10"))
            ' An already-open connection (State 1) is closed and released before a new one is
            ' created in its place.
            If connDB IsNot Nothing AndAlso connDB.State = 1 Then
                connDB.Close()
                connDB = Nothing
            End If
        Catch exInit As Exception
            XLog("ConnectToDSN caught error in former 'On Error Resume Next' initialization: " & exInit.Message)
        End Try
        Try
            connDB = New DorteTia.LightODBC.ADOConnection()
            connDB.ConnectionTimeout = 15 ' seconds
            sUid = lvSysParamUtil.clsSysParamUtil.GetDatabaseUser(sConnDSN)
            sDbType = lvSysParamUtil.clsSysParamUtil.GetDatabaseType(sConnDSN)
            ' InStr returns a position, so any nonzero match counts as True. A driver type
            ' containing *.mdb is treated as Access, with the password from Get_Password.
            If InStr(sDbType, "*.mdb") Then
                sDbType = "Access"
                sPw = Get_Password()
                sConnStr = "DSN=" & sConnDSN & ";UID=" & sUid & ";PWD=" & sPw
                connDB.Open(sConnStr)
            ElseIf InStr(sDbType, "SQL Server") Then
                sDbType = "SQL Server"
                ' Only DSNs not marked as trusted need a password. The stored value is decoded
                ' when it is present.
                If UCase(lvSysParamUtil.clsSysParamUtil.GetDatabaseTrust(sConnDSN)) <> "YES" Then
                    sPw = lvSysParamUtil.clsSysParamUtil.GetDatabasePassword(sConnDSN)
                    If sPw = "" Then
                    Else
                        sPw = decodeString(sPw)
                    End If
                    ' Keeps prompting until a non-blank password is entered. Declining throws,
                    ' which the outer Catch turns into a False result.
                    Do Until sPw <> ""
                        If MessageBox.Show("Do you wish to enter a password?", "DB Password Required", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            Application.UseWaitCursor = False
                            sPw = Trim(InputBox6("Password: ", "Please Enter DB Password"))
                            Application.UseWaitCursor = True
                        Else
                            Throw New UnauthorizedAccessException("Operator failed to provide Password for DSN '" & sConnDSN & "' database")
                        End If
                    Loop
                End If
                'Open DB as SQL Server User
                connDB.ConnectionString = "DSN=" & sConnDSN & ";UID=" & sUid & ";PWD=" & sPw & ";Database=" & lvSysParamUtil.clsSysParamUtil.GetDatabaseName(sConnDSN)
                connDB.Open()

                ' Runs only after Open succeeds. A non-blank password is stored back encoded and
                ' used in the ORM string. A trusted DSN leaves sPw blank, so the ORM string uses
                ' integrated security instead.
                If sPw <> "" Then
                    lvSysParamUtil.clsSysParamUtil.SetDatabasePassword(sConnDSN, encodeString(sPw))
                    sConnStr = String.Format("Server={0};Database={1};UID={2};PWD={3}",
                                             lvSysParamUtil.clsSysParamUtil.GetDatabaseServer(sConnDSN),
                                             lvSysParamUtil.clsSysParamUtil.GetDatabaseName(sConnDSN),
                                             sUid, sPw)
                    ORMGlobal.ConnectionString = sConnStr
                Else
                    '** Add trusted connection str for Trusted applications relying on Windows' Integrated Security context 
                    sConnStr = String.Format("Server={0};Database={1};Integrated Security=True",
                                             lvSysParamUtil.clsSysParamUtil.GetDatabaseServer(sConnDSN),
                                             lvSysParamUtil.clsSysParamUtil.GetDatabaseName(sConnDSN))
                    ORMGlobal.ConnectionString = sConnStr
                End If
            Else
                ' Driver types that match neither branch fail the connect.
                Throw New UnauthorizedAccessException("Unsupported ODBC Database Driver")
            End If
            If bManufOpen Or bBCPOpen Then
                LogThisIDE("Connected to " & sDbType & " database '" & connDB.DefaultDatabase & "'", "MFR_BCP")
            Else
                LogThisIDE("Connected to " & sDbType & " database '" & connDB.DefaultDatabase & "'")
            End If
            connDB.CommandTimeout = 60
            ConnectToDSN = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Unable to Connect to Database")
            LogThisIDE("Error in ConnectToDSN: " & ex.ToString())
            ConnectToDSN = False
        Finally
            Application.UseWaitCursor = False
        End Try
    End Function

    ''' <summary>
    ''' Uses whatever pattern UNAMBIG_DB_DATEFORMAT holds when called.
    ''' </summary>
    Public Function DateToStringForDb(ByVal datIn As Date) As String
        DateToStringForDb = datIn.ToString(UNAMBIG_DB_DATEFORMAT)
    End Function

End Module
