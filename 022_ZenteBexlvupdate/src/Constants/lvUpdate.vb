Imports DorteTia.LightODBC
Imports DorteTia.VB6Library
Imports System.Data
Imports System.Data.Odbc
Imports ZenteBex.lvSysParamUtil
Imports ZenteBex.lvupdate.Constants

Namespace Constants

    Public Class IPJKEY
        Public Const ANTENNA_TX_PWR As String = "0031"
        Public Const TAG_POPULATION As String = "0040"
        Public Const RF_MODE As String = "00D0"
        Public Const SEARCH_MODE As String = "0043"
        Public Const SESSION As String = "0042"
        Public Const REPORT_CONTROL_TAG As String = "00A1"
        Public Const TAG_OP_ENABLE As String = "0047"
        Public Const TAG_OP As String = "0060"
        Public Const READ_MEM_BANK As String = "0063"
        Public Const READ_WORD_POINTER As String = "0064"
        Public Const READ_WORD_CNT As String = "0065"

        Public Const ANTENNAS As String = "FF80"
        Public Const SCAN_TIME_MIN As String = "FF00"
        Public Const SCAN_TIME_MAX As String = "FF01"
        Public Const SCAN_TIME_AFTER_TAG As String = "FF02"
        Public Const TAG_MATCH_CNT As String = "FF03"

        Public Const HEADER As String = "FEED"
    End Class

    Public Class MISC_CONST
        Public Const INVALID_SLOTNUM As Integer = 99999
        Public Const INITIAL_NOTIFY_INTERVAL_SECS As Integer = 5
        Public Const DEFAULT_NOTIFY_INTERVAL_SECS As Integer = 15
        Public Const DATEFORMAT_DISPLAY_DDMM = "dd/MM/yy"
        Public Const DATEFORMAT_DISPLAY_MMDD = "MM/dd/yy"
        Public Const TIMEFORMAT_DISPLAY_AMPM = "h:mm:ss tt"
        Public Const TIMEFORMAT_DISPLAY_24HR = "HH:mm:ss"
        Public Const DBLOCK_EXPIRED As Short = 10 ' seconds
        Public Const LOGLOCK_EXPIRED As Short = 20 ' seconds
        Public Const LOGLOCK_AGED As Short = 6 ' seconds
        Public Const DBLOCK_AGED As Short = 2 ' seconds
        Public Const DBLOCK_RETRIES As Short = 6
        Public Const DBLOCK_RETRY_WAIT As Short = 490 ' milliseconds
        Public Const UNAMBIG_SQLSVR_DATEFORMAT = "yyyyMMdd HH:mm:ss"
        Public Const UNAMBIG_ACCESS_DATEFORMAT = "yyyy-MM-dd HH:mm:ss"
        Public Const HALT_LOG_PROCESS_KEY As String = "HaltLogProcess"
    End Class ' MISC_CONST

    ' these must match entries in strTransactionTranslate as recorded in the lvTranslator code
    Public Class FATE_NAMES
        Public Const FATE_STR_ABSENT = "Missing"
        Public Const FATE_STR_TAMPERED = "Tampered"
        Public Const FATE_STR_CONSUMED = "Consumed"
        Public Const FATE_STR_INCIDENT = "Incident"
        Public Const FATE_STR_PRESENT = "Present"
        Public Const FATE_STR_BROKEN = "Broken"
        Public Const FATE_STR_LOST = "Lost"
        Public Const FATE_STR_EXPIRED = "Expired"
        Public Const FATE_STR_TRANSFER = "Transfer"
    End Class

    Public Class LOCKTYPES
        ' These are bit-wise variables!
        ' Make sure all lvfxxx code is synced to these values.
        Public Const LT_UNDEFINED As Short = 0
        Public Const LT_ELOCK As Short = 1
        Public Const LT_GALLETEC As Short = 2
        Public Const LT_DORTATRO As Short = 4
        Public Const LT_OEM As Short = 8
        Public Const LT_CABINET As Short = 16
        Public Const LT_E150 As Short = 32
    End Class

End Namespace


Public Class CfuFalseParams
    Private m_sLSN As String
    Private m_jcIs As JColDLL.jCollection
    Private m_bPullFromGroups As Boolean
    Private m_sLockIs As String

    Public Property bPullFromGroups() As Boolean
        Get
            Return m_bPullFromGroups
        End Get
        Set(ByVal value As Boolean)
            m_bPullFromGroups = value
        End Set
    End Property

    Public Property jcIs() As JColDLL.jCollection
        Get
            Return m_jcIs
        End Get
        Set(ByVal value As JColDLL.jCollection)
            m_jcIs = value
        End Set
    End Property

    Public Property sLockIs() As String
        Get
            Return m_sLockIs
        End Get
        Set(ByVal value As String)
            m_sLockIs = value
        End Set
    End Property

    Public Property sLSN() As String
        Get
            Return m_sLSN
        End Get
        Set(ByVal value As String)
            m_sLSN = value
        End Set
    End Property

End Class

Public Enum DBLOwner ' used with GetDBL
    Lockview
    Lockserv
    Notifier
    lvUpdate
End Enum

Public Enum DBLType
    ''' <summary>
    ''' The values are the character codes of K, M and O (75, 77 and 79).
    ''' </summary>
    LSN_DBL = Asc("K")
    Global_DBL = Asc("M")
    Logs_DBL = Asc("O")
End Enum

Public Enum ProxCardFormat
    pcf26 = 0   ' 32,768 V
    pcf33 = 1   ' 4,096 P
    pcf33B = 2   ' 4,096 P
    pcf34 = 3   ' 10,625 P
    pcf35 = 4   ' 16,383 P
    pcf35B = 5   ' 16,383 P
    pcf36SG = 6   ' 65,535 P
    pcf36G10901 = 7   ' 65,535 P
    pcf37 = 8   ' 63,511 Access Only
    pcf37FC = 9   ' 63,511 Access Only
    pcf37B4 = 10   ' 131,071 P
    pcf42 = 11   ' 2,097,151 Access Only
    pcf48 = 12   ' 281,474,976,710,655 BCD prox42 Version 1 bytes
    pcf36H = 13
End Enum

Public Enum ProxReaderType
    Standard
    iClass
End Enum

Module modDB
    ''' <summary>
    ''' Starting values that apply only until InitDbParams first runs and replaces them with the
    ''' machine settings.
    ''' </summary>
    Public sqlRetryWait As Integer = 199 ' milliseconds
    Public sqlMaxRetries As Integer = 10
    Public sLastDSN As String = "NoNe"
    ''' <summary>
    ''' Both stay empty until InitDbParams runs. TIMEFUNCTION also decides how
    ''' AddColValForInsertUpdate writes booleans.
    ''' </summary>
    Public TIMEFUNCTION As String = ""
    Public UNAMBIG_DB_DATEFORMAT As String = ""

    ' modDB functions trap and throw DataException (rather than the non-specific Exception). Let the calling level trap (or not) and decide whether to throw.
    Private Sub ThrowDataErr(ByVal errString As String)
        ' truncate overly long error strings like those that contain entire updated records
        Dim MAXERRLEN As Integer = ((600))
        ' Messages shorter than 600 characters are thrown whole. This Sub never returns
        ' normally.
        If errString.Length < MAXERRLEN Then Throw New DataException(errString)
        Dim HEADROOM As Integer = ((200))
        Const DOTDOTDOT = ((15))
        ' Keeps the first 385 characters (600 - 200 - 15) and the last 200, joined by the
        ' 13-character marker, so a 1,000-character message is thrown as 598 characters.
        Dim posDotDotDot As Integer = MAXERRLEN - HEADROOM - DOTDOTDOT
        Dim trailingPart As Integer = errString.Length - HEADROOM
        Const sDotDotDot As String = "...(trunc)..."
        Throw New DataException( _
           errString.Substring(0, posDotDotDot) & sDotDotDot & errString.Substring(trailingPart))
    End Sub

    Public Function ExecuteSqlRS(ByVal sql As String) As ADORecordset
        Dim ssqlRetries As Short = 0
        Dim Sqlsucceeded As Boolean = False
        Dim sTmpSql As String = ""
        Dim rsTmp As New ADORecordset
        ' Each attempt opens its own connection, and only the last failure's text is kept in
        ' sTmpSql. With sqlMaxRetries at 3 and sqlRetryWait at 99, the call sleeps about 300
        ' ms in total before giving up. If sqlMaxRetries is 0 or less the loop never runs, and
        ' an unfilled recordset is returned with no error.
        While Not Sqlsucceeded And ssqlRetries < sqlMaxRetries
            Try
                Using newDbConn As ADOConnection = GetNewDbConn()
                    rsTmp = newDbConn.Execute(sql)
                    Sqlsucceeded = True
                End Using
            Catch ex As Exception
                ssqlRetries += 1
                System.Threading.Thread.Sleep(sqlRetryWait)
                sTmpSql = String.Format( _
                   "Error in ExecuteSqlRS('{0}') {1}{2}", _
                   sql, vbCrLf, ex)
            End Try
        End While
        ' Retries are logged only when the statement finally succeeds. After the last failed
        ' attempt the error is thrown as a DataException.
        If ssqlRetries > 0 Then
            If Sqlsucceeded Then
                Xlog("lvu.ExecuteSqlRS2() succeeded after " & CStr(ssqlRetries) _
                   & " retries -->" & vbCrLf & "   on SQL: " & sql)
            Else
                ThrowDataErr(sTmpSql)
            End If
        End If
        Return rsTmp
    End Function

    ' This function does not return recordsets, SELECTs or stored procedures that return a recordset
    Public Sub ExecuteSqlNonQuery(ByVal sql As String)
        Dim ssqlRetries As Short = 0
        Dim Sqlsucceeded As Boolean = False
        Dim sTmpSql As String = ""
        ' Same retry rules as ExecuteSqlRS.
        While Not Sqlsucceeded And ssqlRetries < sqlMaxRetries
            Try
                Using newDbConn As ADOConnection = GetNewDbConn()
                    Using oc As New Odbc.OdbcCommand(sql, newDbConn.OdbcConnection)
                        oc.ExecuteNonQuery()
                    End Using
                    newDbConn.Close()
                End Using
                ' Success is recorded only after the connection has closed. A failure while
                ' closing counts as a failed attempt, and the statement is sent again on the
                ' next pass.
                Sqlsucceeded = True
            Catch ex As Exception
                ssqlRetries += 1
                System.Threading.Thread.Sleep(sqlRetryWait)
                sTmpSql = String.Format( _
                   "Error in ExecuteSqlNonQuery('{0}') {1}{2}", _
                   sql, vbCrLf, ex)
            End Try
        End While
        If ssqlRetries > 0 Then
            If Sqlsucceeded Then
                Xlog("lvu.ExecuteSqlNonQuery succeeded after " & CStr(ssqlRetries) _
                   & " retries --> On SQL: " & sql)
            Else
                ThrowDataErr(sTmpSql)
            End If
        End If
    End Sub
    Public Function GetNewDbConn() As ADOConnection
        ' for Update use only
        Dim newConn As ADOConnection
        ' The DSN is read again on every call, so a changed DSN takes effect on the next
        ' connection.
        Dim sDSN As String = clsSysParamUtil.GetMachineValue("DSN", "")
        Dim MDBuid As String = ""
        Dim MDBpwd As String = ""
        Dim ConnStr As String = ""
        Try
            newConn = New ADOConnection()
            newConn.ConnectionTimeout = 15
            ' switch to DSN userid and password, if provided.
            MDBuid = clsSysParamUtil.GetDatabaseUser(sDSN)
            If isAccessDb() Then
                MDBpwd = Get_Password()
                ConnStr = String.Format("DSN={0};UID={1};PWD={2}", sDSN, MDBuid, MDBpwd)
                ' In the Access branch a bad connection string is only logged. The Open that
                ' follows is what fails and throws.
                Try
                    newConn.ConnectionString = ConnStr
                Catch ex As Exception
                    Xlog("**** MDB.ConnectionString ERR --> " & vbCrLf & ex.ToString)
                End Try
                Try
                    newConn.Open()
                Catch ex As Exception
                    LogThisIDE("**** MDB.Open() ERR --> " & vbCrLf & ex.ToString, False)
                    Throw
                End Try
            ElseIf isSqlServerDb() Then
                ' assume SQLServer back end, not Oracle
                If (UCase(clsSysParamUtil.GetDatabaseTrust(sDSN)) <> "YES") Then
                    ' Network ID User
                    MDBpwd = clsSysParamUtil.GetDatabasePassword(sDSN)
                    If MDBpwd <> "" Then
                        MDBpwd = decodeString(MDBpwd)
                    Else      ' stop and fix
                        ' Thrown inside the outer Try, so ErrLog also records it before it
                        ' reaches the caller.
                        Throw New DataException("Missing User Password for Db")
                    End If
                End If
                Try
                    ConnStr = String.Format("DSN={0};UID={1};PWD={2};Database={3}", sDSN, MDBuid, MDBpwd, clsSysParamUtil.GetDatabaseName(sDSN))
                    newConn.ConnectionString = ConnStr
                Catch ex As Exception
                    LogThisIDE("******* GetNewDbConn:  MSSQL newDbConn.ConnectionString ERR --> " & vbCrLf & ex.ToString, False)
                    Throw
                End Try
                Try
                    newConn.Open()
                Catch ex As Exception
                    LogThisIDE("******* GetNewDbConn: MSSQL newDbConn.Open() ERR --> " & vbCrLf & ex.ToString, False)
                    Throw
                End Try
            Else
                Throw New DataException("Unsupported database in GetNewDbConn?")
            End If
            ' Set after Open. Every command on this connection may run up to 120 seconds,
            ' while opening is limited to 15.
            newConn.CommandTimeout = 120
            ' If the connection is made to MS Access and is used to insert or update records,
            ' you must close the updatable Recordset before processing any other commands that involve
            ' addressing the data or schema using the same database connection.
            Return newConn
        Catch ex As Exception
            ' failed to connect and open
            ErrLog(ex, "")
            Throw
        Finally
            ' SaveLog runs whether or not the connection opened.
            SaveLog()
        End Try
    End Function
    Public Function isAccessDb() As Boolean
        ' InStr returns the match position, so any nonzero position counts as True. Callers
        ' test this before isSqlServerDb, so a type text that contains both "*.mdb" and "SQL
        ' Server" is treated as Access.
        If InStr(clsSysParamUtil.GetDatabaseType(clsSysParamUtil.GetMachineValue("DSN", "")), "*.mdb") Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function isSqlServerDb() As Boolean
        If InStr(clsSysParamUtil.GetDatabaseType(clsSysParamUtil.GetMachineValue("DSN", "")), "SQL Server") Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub InitDbParams()
        ' This function is processed on startup, each time the DSN changes, and at each heatbeat
        Dim sCurrDSN As String = clsSysParamUtil.GetMachineValue("DSN", "GetDSNError")

        Dim sLogPrefix As String = sCS & ": v" & 200527 & ": "
        Try
            ' sLastDSN starts as "NoNe", so the first call always initializes and does not log
            ' a switch. Later calls do nothing until the DSN value changes.
            If sCurrDSN <> sLastDSN Then
                If sLastDSN <> "NoNe" Then
                    LogThisIDE(sLogPrefix & "*** DSN SWITCHED from " & sLastDSN & " to " & sCurrDSN, False)
                End If
                If isAccessDb() Then
                    LogThisIDE(sLogPrefix & "*** Initializing MS Access DB params...", False)
                    TIMEFUNCTION = "NOW()"
                    UNAMBIG_DB_DATEFORMAT = MISC_CONST.UNAMBIG_ACCESS_DATEFORMAT
                ElseIf isSqlServerDb() Then
                    LogThisIDE(sLogPrefix & "*** Initializing SQL Server DB params...", False)
                    TIMEFUNCTION = "GETDATE()"
                    UNAMBIG_DB_DATEFORMAT = MISC_CONST.UNAMBIG_SQLSVR_DATEFORMAT
                Else
                    Throw New DataException("*** The ODBC driver used by DSN " _
                                            & sCurrDSN & " is not supported.")
                End If
                ' Set only after the driver type is recognised, so an unsupported DSN is
                ' checked again and throws on every call.
                sLastDSN = sCurrDSN
                ' Once initialized, the retry settings default to 99 ms and 3 attempts,
                ' replacing the module's starting values of 199 ms and 10. An unparsable
                ' setting falls back to the same defaults.
                Try
                    sqlRetryWait = CInt(clsSysParamUtil.GetMachineValue("SqlRetryWait", "99"))
                Catch ex As Exception
                    sqlRetryWait = 99
                End Try
                Try
                    ' changed all  Sql wait parameters to common default of 3  
                    sqlMaxRetries = CInt(clsSysParamUtil.GetMachineValue("SqlMaxRetries", "3"))
                Catch ex As Exception
                    sqlMaxRetries = 3
                End Try
            End If
        Catch ex As Exception
            ErrLog(ex, sLogPrefix & "in InitDbParams")
            Throw
        Finally
            SaveLog()
        End Try
    End Sub

    Private Function Get_Password() As String
        ' Change this to make sure all of your program instances, on all workstations, 
        ' use the same password. Name is historical.
        Get_Password = "YOUR_MDB_PASSWORD"
    End Function

    Public Function DateToStringForDb(ByVal datIn As DateTime) As String
        ' Function to return a DateTime in a used-in-db format.
        ' The format used *must* be timezone independent, have no embedded blanks, and must
        '   produce a date whose 'natural sort' is chronological. For example "June 30 2006" is a
        '   bad format while "06/30/2006" is a good one.
        Return datIn.ToString(UNAMBIG_DB_DATEFORMAT)

    End Function ' DateToStringForDb()
    Private Sub FinishAddColVal( _
     ByVal sColName As String _
     , ByVal sFormattedColVal As String _
     , ByVal bInsert As Boolean _
     , ByRef sSqlColsVals As String _
     , ByRef sSqlVals As String)
        ' Used only when adding Insert values to table columns, eg:
        '
        '  INSERT INTO TheTable (Col1, Col2, Col3) VALUES (val1, val2, val3)
        '
        ' 2 strings are built up - sSqlColsVals - 'Col1, Col2'
        ' and sSqlVals - 'val1, val2'
        ' Can also be used when Add col vals to table columns for update, eg:
        '   UPDATE TheTable SET Col1=val1, Col2=val2
        ' ... in which case both strings are taken together to
        '   produce the SQL statement.
        If bInsert Then
            ' Insert example: adding A with 5 and then B with "x" gives sSqlColsVals "A,B" and
            ' sSqlVals "5,'x'". In update mode the same calls give "A=5,B='x'" and leave
            ' sSqlVals untouched. An empty string marks the first call, so both strings must
            ' start as "".
            If sSqlColsVals = "" Then
                sSqlColsVals = sColName ' 1st time starts new string
            Else
                sSqlColsVals = sSqlColsVals & "," & sColName
            End If
            If sSqlVals = "" Then
                sSqlVals = sFormattedColVal 'first time starts new string
            Else
                sSqlVals = sSqlVals & "," & sFormattedColVal
            End If
        Else
            If sSqlColsVals = "" Then
                sSqlColsVals = sColName & "=" & sFormattedColVal 'first time
            Else
                sSqlColsVals = sSqlColsVals & "," & sColName & "=" & sFormattedColVal
            End If
        End If
    End Sub
    Public Sub AddColValForInsertUpdate( _
     ByVal sColName As String _
     , ByVal lColVal As Long _
     , ByVal bInsert As Boolean _
     , ByRef sSqlColsVals As String _
     , ByRef sSqlVals As String)
        ' Used only to add Insert values to table columns
        FinishAddColVal(sColName, CStr(lColVal), bInsert, sSqlColsVals, sSqlVals)
    End Sub
    Public Sub AddColValForInsertUpdate( _
        ByVal sColName As String _
        , ByVal bColVal As Boolean _
        , ByVal bInsert As Boolean _
        , ByRef sSqlColsVals As String _
        , ByRef sSqlVals As String)
        ' Used only to add Insert values to table columns
        Dim sTempValue As String = ""
        ' Decided by TIMEFUNCTION, so InitDbParams must run first; before that, booleans are
        ' written unquoted as for Access. SQL Server gets 'True' or 'False', and Access gets
        ' True or False.
        If TIMEFUNCTION = "GETDATE()" Then ' SQL SERVER boolean values are quoted strings
            sTempValue = "'" & CStr(bColVal) & "'"
        Else ' Access boolean column values are stored as real Boolean values (-1 = 'True; 0 - 'False')
            sTempValue = CStr(bColVal)
        End If
        FinishAddColVal(sColName, sTempValue, bInsert, sSqlColsVals, sSqlVals)
    End Sub
    Public Sub AddColValForInsertUpdate( _
     ByVal sColName As String _
     , ByVal datColVal As DateTime _
     , ByVal bInsert As Boolean _
     , ByRef sSqlColsVals As String _
     , ByRef sSqlVals As String)
        ' Dates are quoted and use the database's format from DateToStringForDb.
        FinishAddColVal(sColName, "'" & DateToStringForDb(datColVal) & "'", bInsert, sSqlColsVals, sSqlVals)
    End Sub
    Public Sub AddColValForInsertUpdate( _
     ByVal sColName As String _
     , ByVal sColVal As String _
     , ByVal bInsert As Boolean _
     , ByRef sSqlColsVals As String _
     , ByRef sSqlVals As String)
        ' Embedded single quotes are doubled, so O'Neil is written as 'O''Neil'.
        FinishAddColVal(sColName, "'" & Replace(sColVal, "'", "''") & "'", bInsert, sSqlColsVals, sSqlVals)
    End Sub


End Module

Module modUtility
    Public Function GetGlobalAlertsObjectLVU() As JColDLL.jCollection
        ' This function returns the current global alerts object.
        ' Use MinsLevel1 and TimesLevel1, skip BattAlert....
        Dim returnVal As New JColDLL.jCollection
        Dim tmp As String = GetDbKeyValueLVU("GlobalAlert", "X")
        ' "X" marks a missing key. The first read stores the defaults, with BattAlertArmed
        ' removed and Global set to 1, so later reads return the stored copy instead.
        If tmp = "X" Then
            returnVal = GetDefaultAlertsObject()
            returnVal.qi("Alerts").removeName("BattAlertArmed")
            returnVal.qi("Alerts").qi("Global").i = ((1))
            SetDbKeyValue("GlobalAlert", returnVal.dumpString)
        Else
            returnVal.importString(tmp)
        End If
        Return returnVal.clone

    End Function

    Private Function GetDefaultAlertsObject() As JColDLL.jCollection
        ' returned values are both Alerts and GlobalAlerts.
        ' if writing a global is desired, use .qi("Alerts").qi("Global").i = (0, 1, 2,...)

        ' create together with RawAlertsObject in modSetupState !

        Dim returnVal As New JColDLL.jCollection
        returnVal.AddList("Alerts", New JColDLL.jCollection)

        ' belt and suspenders just ... NEVER instantiates this alert
        returnVal.qi("Alerts").AddInt("BreakIn", ((0)))

        ' belt and suspenders just ... NEVER instantiates this alert
        returnVal.qi("Alerts").AddInt("Ajar", ((0)))

        ' belt and suspenders just ... NEVER instantiates this alert
        returnVal.qi("Alerts").AddInt("BattAlert", ((0)))

        returnVal.qi("Alerts").AddInt("OverDue", ((0)))
        ' this is used by webui, mainly, and is more detailed then just the armed state.
        returnVal.qi("Alerts").AddInt("Global", ((0)))
        returnVal.qi("Alerts").AddInt("TempAlert", ((0)))

        returnVal.qi("Alerts").AddInt("BattAlertArmed", ((1)))

        ' alert repeats are stored in the database
        ' redundant to GetLocksAlertUDetMinsLevel1(),  GetLocksAlertUDetTimesLevel1(), but 
        ' authoritative here.
        returnVal.qi("Alerts").AddList("AlertRepeats", New JColDLL.jCollection)
        ' Level 1 defaults to 10 minutes and 2 repeats; levels 2 and 3 default to zero.
        returnVal.qi("Alerts").qi("AlertRepeats").AddInt("MinsLevel1", ((10)))
        returnVal.qi("Alerts").qi("AlertRepeats").AddInt("TimesLevel1", ((2)))
        returnVal.qi("Alerts").qi("AlertRepeats").AddInt("MinsLevel2", ((0)))
        returnVal.qi("Alerts").qi("AlertRepeats").AddInt("TimesLevel2", ((0)))
        returnVal.qi("Alerts").qi("AlertRepeats").AddInt("MinsLevel3", ((0)))
        returnVal.qi("Alerts").qi("AlertRepeats").AddInt("TimesLevel3", ((0)))
        Return returnVal.clone
    End Function

    Public Function LockIsCurrent(ByVal sLSN As String) As Boolean
        Dim sSQL As String
        sSQL = String.Format( _
     "SELECT COUNT(LockSN) FROM lsLocks WHERE PollTime >= UpdateTime AND RecordType = 1 AND LockSN = '{0}'", _
      Replace(sLSN, "'", "''"))
        ' COUNT always yields one row, so for an unknown lock GetSqlScalar returns 0 here
        ' instead of throwing. A lock counts as current when it has a RecordType 1 row polled
        ' at or after its update time.
        If GetSqlScalar(sSQL) = 0 Then
            Return False
        End If
        Return True
    End Function

    Public Function DbIsCurrent(ByVal sLSN As String) As Boolean
        ' i.e., db has informed server of current lock state
        Dim sSQL As String
        sSQL = String.Format( _
     "SELECT COUNT(LockSN) FROM lsLocks WHERE IsTime >= UpdateTime AND RecordType = 1 AND LockSN = '{0}'", _
      Replace(sLSN, "'", "''"))
        ' Same rule as LockIsCurrent, but compares IsTime instead of PollTime.
        If GetSqlScalar(sSQL) = 0 Then Return False
        Return True
    End Function

    Public Function GetCredTypeFromPin(ByVal sPIN As String) As String
        ' returns "Encrypted User Code"   or RFID   or biometrics  etc.
        Dim enc As New ZenteBex.lvCred.clsCrypt()
        Return enc.GetCredType(sPIN)
    End Function

    Public Function ValidCred(ByVal sPlainCred As String, ByVal sType As String) As Boolean
        ' Accepts plaintext code to be checked as well as credential type.
        ' Checks valid format and checksum if any.
        ' Returns True if valid, False if invalid format.
        Dim enc As New ZenteBex.lvCred.clsCrypt()
        Return enc.ValidCred(sPlainCred, sType)
    End Function

    Public Function decodeString(ByVal sEncoded As String) As String
        ' Enter with encrypted string, returns string
        Dim enc As New ZenteBex.lvCred.clsCrypt()
        ' GetNewDbConn uses this to decode the stored SQL Server password.
        Return enc.decrypt_password(sEncoded)
    End Function

    Public Function EncryptCredType(ByRef sCred As String, ByVal sType As String) As String
        ' Used to subsequently sort plain text credentials into a detectable character variable, and encrypt as well.
        ' returns the encoded credential
        Dim enc As New ZenteBex.lvCred.clsCrypt()
        Return enc.EncryptCredType(sCred, sType)

    End Function

    Public Function binn(ByVal sData As String, _
       ByVal bits As Short, _
       ByVal msg As String) As String
        ' input is string form of integer.
        ' output if valid is bits chars of 0 or 1
        ' if invalid, result is a message.
        Dim en As Double
        Dim k As Short
        Dim temp As String = ""

        ' Val reads only the leading number, so "12abc" is accepted as 12, while "00" and
        ' "abc" give 0 and are rejected. Every error result starts with "(", which parity_fix
        ' uses to skip its work.
        en = Val(sData)
        If sData = "" Then
            binn = "(Please type in " & msg & ")"
        ElseIf (en <> Int(en)) Or (en = ((0)) And sData <> "0") Then
            binn = "(" & msg & " is not a number)"
        ElseIf en > 2 ^ bits - 1 Then
            binn = "(" & msg & " must be 0 to " & CStr(2 ^ bits - 1) & ")"
        Else
            temp = ""
            ' Builds bits from the least significant upward, padded on the left to exactly
            ' bits characters: "5" with 4 bits gives "0101". Negative values are not rejected.
            ' Flooring makes them come out in two's complement, so "-3" with 4 bits gives
            ' "1101".
            For k = 1 To bits
                If en / 2 <> Int(en / 2) Then
                    temp = "1" & temp
                Else
                    temp = "0" & temp
                End If
                en = Int(en / 2)
            Next k
            binn = temp
        End If
    End Function

    Public Sub parity_fix(ByRef sData As String, _
         ByVal tmpl As String, _
         Optional ByVal bEvenParity As Boolean = True)
        ' Works for any size word.
        ' tmpl must be a binary string as long as the word, big-endian, with an asterisk 
        '   as the first bit of the target to be changed. 
        ' sData is the binary target string, big-endian, whose length must match the template's length,
        '   of the same length and radix as the template string.
        '
        Dim i As Short
        Dim j As Short
        Dim odd As Boolean
        Dim tpj As Short
        ' check for problems with input
        If InStr(sData, "(") = 0 Then
            If Len6(sData) <> Len6(tmpl) Then
                sData = "(Internal length mismatch)"
                Exit Sub
            Else
                ' tmpl must contain "*"; without it tpj is 0 and the Mid assignment raises an
                ' error. The "*" position itself is never counted, because only positions
                ' marked "1" in tmpl are.
                tpj = CShort(InStr(tmpl, "*"))
                For i = 1 To Len6(sData)
                    If Mid(sData, i, 1) = "1" And Mid(tmpl, i, 1) = "1" Then
                        j = j + 1
                    End If
                Next i

                ' odd is True when the count is even. Example with even parity: sData "0100"
                ' with tmpl "*111" counts one bit, so the target becomes 1, giving "1100".
                ' With odd parity it becomes 0.
                If ((j / 2) <> Int(j / 2)) Then
                    odd = False
                Else
                    odd = True
                End If
                If (bEvenParity And odd) Or (bEvenParity = False And Not odd) Then
                    Mid(sData, tpj, 1) = "0"
                Else
                    Mid(sData, tpj, 1) = "1"
                End If
            End If
        End If
    End Sub

    Public Function hex2(ByVal n As Short) As String
        ' Always returns a string of length 2.
        hex2 = Right(Hex(n + 256), 2)
    End Function
    Public Function LockIsDortaTroLVU(ByVal LSN As String) As Boolean
        If GetSqlScalar(String.Format( _
           "SELECT Count(*) FROM Locks WHERE LockType = 'S' AND LockSN = '{0}'", _
           Replace(LSN, "'", "''"))) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetLatchNameLVU( _
   ByVal LSN As String, _
   ByVal iLnum As Short) As String
        ' Function returns the metadata Latch name that does not conflict with 
        '   reserved name [Latch].
        '
        ' LockSN is the index to the metadata set, [Latch]
        ' LatchNum is the hardware Latch number, not the reserved
        '   meta-fieldname.
        '
        ' If the database has already been populated, the proper latchname is
        '   always returned.
        ' If the database was NOT yet populated by the device,
        '   for MultiLatchid locks, a default lockname is created.
        ' For singleLatchid locks, "Latch n" is returned.
        Dim returnVal As String
        Dim locktype As Byte
        Dim defaultLatchName As String
        returnVal = ""
        Try
            returnVal = GetSqlString( _
               "SELECT Lname" & _
               " FROM Latch" & _
               " WHERE LockSN = '" & Replace(LSN, "'", "''") & "'" & _
               " AND LatchNum = " & iLnum)
        Catch
            returnVal = ""
        End Try
        ' If Latch name has not yet been created (early install?), provide a default
        If returnVal = "" Then
            ' GetLatchConfig returns 0 when it cannot read the lock, so such locks get "Latch
            ' n".
            If LockIsMultilatchLVU(LSN) Then
                If LockIsDortaTroLVU(LSN) Then
                    locktype = LOCKTYPES.LT_DORTATRO
                Else
                    locktype = LOCKTYPES.LT_ELOCK
                End If
                defaultLatchName = GetDefaultLatchNameLVU(locktype, iLnum)
                returnVal = defaultLatchName
            Else
                returnVal = "Latch " & iLnum
            End If
        End If
        Return returnVal
    End Function

    Public Function GetDefaultLatchNameLVU(ByVal LockType As Byte _
       , ByVal latchNum As Short) As String
        ' Returns builtin but viable naming for LockTypes that least
        '   ambiguously look like 'Hub1 Latch3' or 'Slave0F Main'
        ' These names normally set by user, overriding this builtin,
        '   but user may not name until much later than creation of a new
        '   multiple Latch Lock. Based on DORTATRO locktypes, so only use for
        '   the multilatch elock or thereafter.
        Dim returnVal As String
        ' Tested bit-wise, so a type that combines LT_DORTATRO with other flags still gets Slave
        ' naming. Latch 32 is "Main" and latch 16 becomes "Slave0F". Other types use hub
        ' naming, so latch 11 becomes "Hub2 Latch3".
        If (LockType And LOCKTYPES.LT_DORTATRO) <> 0 Then
            If latchNum = 32 Then
                returnVal = "Main"
            Else
                returnVal = "Slave" & GetSlaveHexFromLatchNumLVU(latchNum)
            End If
        Else    ' single hub item or standard elock
            returnVal = "Hub" & GetHubIDFromLatchNum(latchNum) _
               & " Latch" & GetHubLatchNumFromLatchNum(latchNum)
        End If
        Return returnVal
    End Function


    Public Function GetSqlScalar(ByVal sSQL As String) As Integer
        ' Function returns the integer in the first column of the first row.
        Try
            Using rs1 As ADORecordset = ExecuteSqlRS(sSQL)
                ' Empty and NULL results are errors here, not zero. The Catch below rethrows
                ' every failure as a plain Exception carrying the query text, so the original
                ' exception type is lost.
                If rs1.EOF Then
                    rs1.Close()
                    Throw New Exception("FYI - Empty recordset")
                End If
                If IsNull6(rs1.Fields(0).Value) Then
                    rs1.Close()
                    Throw New NullReferenceException("FYI - NULL value returned")
                End If
                Dim iReturn As Integer = Convert.ToInt32(rs1.Fields(0).Value)
                rs1.Close()
                Return iReturn
            End Using
        Catch ex As Exception
            ' if we are here, there is either no such record (sql error) or 
            ' no such field (sql error) or an empty or null result.
            ' Warning: if latchnum is wrong type, eg String vs Integer, we get an opaque error.
            Throw New Exception(String.Format("{0} in GetSqlScalar on query:{1} --> {2}", _
                        ex.Message, vbCrLf, sSQL))
        End Try
    End Function

    Public Function GetSqlString(ByVal sSQL As String) As String
        ' Function returns the string in the first column of the first row.
        Try
            Using rs1 As ADORecordset = ExecuteSqlRS(sSQL)
                ' Empty or NULL results throw instead of returning "".
                If rs1.EOF OrElse IsNull6(rs1.Fields(0).Value) Then
                    Throw New NullReferenceException( _
                        String.Format("FYI - Empty or Null in GetSqlString on query:{0} --> {1}", _
                        vbCrLf, sSQL))
                End If
                Return Convert.ToString(rs1.Fields(0).Value)
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetLatchConfig(ByVal LSN As String) As Short
        ' Any failure returns 0, including a missing lock, a NULL LatchConfig, a value too
        ' large for Short, or a database error.
        Try
            Return CShort(GetSqlScalar( _
               "SELECT LatchConfig FROM Locks" & _
               " WHERE LockSN = '" & Replace(LSN, "'", "''") & "'"))
        Catch ex As Exception
            ' Backdoor lockserv code ...
            ' this function is depended on to return Latch Config
            ' however, Latch config is sometimes not set yet id the install process.
            Return 0
        End Try
    End Function

    Public Function LockIsMultilatchLVU(ByVal LSN As String) As Boolean
        ' Above 3 is multi-latch and exactly 3 is indi-latch; lower values are neither.
        If GetLatchConfig(LSN) > 3 Then Return True
        Return False
    End Function
    Public Function LockIsIndiLatchLVU(ByVal LSN As String) As Boolean
        ' '2 Hub elock
        If GetLatchConfig(LSN) = 3 Then Return True
        Return False
    End Function

    Public Function GetHubIDFromLatchNum(ByVal latchNum As Short) As String
        ' Eight latches per hub, numbered from 1: latches 1-8 are hub 1 and 9-16 are hub 2.
        Return CStr(CShort((latchNum - 1) \ 8 + 1))
    End Function
    Public Function GetHubLatchNumFromLatchNum(ByVal Latchnum As Short) As String
        ' Returns the latchnum that corresponds with the hub.
        Dim HubLatchnum As Short
        ' Position within the hub. A multiple of 8 maps to 8, so latch 16 is hub 2 latch 8.
        HubLatchnum = CShort(Latchnum Mod 8)
        If HubLatchnum = 0 Then
            Return "8"
        Else
            Return CStr(HubLatchnum)
        End If
    End Function
    Public Function GetSlaveHexFromLatchNumLVU(ByVal lnum As Short) As String
        ' Function returns the LockView type of hex identifier that points to the 
        ' Selected Latch on the Selected Lock.
        Return hex2(CShort(lnum - 1))
    End Function

End Module
