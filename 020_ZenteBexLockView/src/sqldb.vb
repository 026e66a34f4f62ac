' Builds SQL column and value fragments, manages the shared update lock, and opens the ODBC
' connection. The AddColValForInsertUpdate overloads format a value by its type, then append it
' through FinishAddColVal to two accumulating strings the caller supplies. GetDbLock,
' RefreshDbLock and DropDbLock all go through one clsUpdate instance with the LockView owner.
' SetConnObject picks Access or SQL Server from the DSN settings and opens the connection. It also
' sets OleDbConnString and the ORM connection string, so later ContextSql contexts reach the same
' database.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports ZenteBex.lvSysParamUtil.clsSysParamUtil
Imports DorteTia.LightODBC
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.lvupdate

Public Module SqlDb
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Constants
    Public TIMEFUNCTION As String = ""
    ''' <summary>
    ''' DateToStringForDb formats with this pattern, so it must be assigned before main-database
    ''' dates are written.
    ''' </summary>
    Public UNAMBIG_DB_DATEFORMAT As String = ""
    '
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Enum DbType
        SqlServer
        Access
    End Enum
    ''' <summary>
    ''' One instance serves every lock call in this module.
    ''' </summary>
    Private ReadOnly _lvu As New clsUpdate

    ''' <summary>
    ''' In insert mode, column names go to colsVals and values to vals as parallel comma lists. In
    ''' update mode, "col=value" pairs go to colsVals and vals is untouched. Adding A=1 then B=2
    ''' gives "A,B" and "1,2" for insert, or "A=1,B=2" for update. An empty string marks the first
    ''' item, so callers start both strings as "".
    ''' </summary>
    Private Sub FinishAddColVal(ByVal col As String, ByVal formattedColVal As String, ByVal isInsert As Boolean, ByRef colsVals As String, ByRef vals As String)
        If isInsert Then
            If colsVals = "" Then
                colsVals = col
            Else
                colsVals &= "," & col
            End If
            If vals = "" Then
                vals = formattedColVal
            Else
                vals &= "," & formattedColVal
            End If
        Else
            If colsVals = "" Then
                colsVals = col & "=" & formattedColVal
            Else
                colsVals &= "," & col & "=" & formattedColVal
            End If
        End If
    End Sub

    ''' <summary>
    ''' Numbers are written unquoted.
    ''' </summary>
    Public Sub AddColValForInsertUpdate(ByVal col As String, ByVal colVal As Long, ByVal isInsert As Boolean, ByRef colVals As String, ByRef sqlVals As String)
        FinishAddColVal(col, CStr(colVal), isInsert, colVals, sqlVals)
    End Sub

    ''' <summary>
    ''' Access takes the bare text True or False; other databases get it quoted, as 'True'. isAccess
    ''' forces the Access form even when IsAccessDb is False.
    ''' </summary>
    Public Sub AddColValForInsertUpdate(ByVal col As String, ByVal colVal As Boolean, ByVal isInsert As Boolean, ByRef colVals As String, ByRef vals As String, Optional isAccess As Boolean = False)
        Dim strVal As String
        If isAccess Then
            strVal = CStr(colVal)
        Else
            If IsAccessDb Then
                strVal = CStr(colVal)
            Else
                strVal = "'" & CStr(colVal) & "'"
            End If
        End If
        FinishAddColVal(col, strVal, isInsert, colVals, vals)
    End Sub

    ''' <summary>
    ''' With isTargetIsNotMainDb the fixed yyyy-MM-dd HH:mm:ss pattern is used; otherwise the
    ''' module's UNAMBIG_DB_DATEFORMAT. Both forms are quoted.
    ''' </summary>
    Public Sub AddColValForInsertUpdate(ByVal col As String, ByVal colVal As Date, ByVal insert As Boolean, ByRef colsVals As String, ByRef vals As String, Optional isTargetIsNotMainDb As Boolean = False)
        If isTargetIsNotMainDb Then
            FinishAddColVal(col, "'" & colVal.ToString("yyyy-MM-dd HH:mm:ss") & "'", insert, colsVals, vals)
        Else
            FinishAddColVal(col, "'" & DateToStringForDb(colVal) & "'", insert, colsVals, vals)
        End If
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty quoted string. Single quotes are doubled, so O'Neil becomes
    ''' 'O''Neil'.
    ''' </summary>
    Public Sub AddColValForInsertUpdate(ByVal col As String, ByVal val As String, ByVal insert As Boolean, ByRef colVals As String, ByRef vals As String)
        FinishAddColVal(col, "'" & If(val, "").Replace("'", "''") & "'", insert, colVals, vals)
    End Sub

    Public Sub RefreshDbLock()
        _lvu.RefreshDbLock(DbOwner.LockView)
    End Sub
    ''' <summary>
    ''' Makes one attempt, then up to loopLimit retries, so at most four calls. If the second call
    ''' succeeds, loopCtr is 1 and the bar shows 1 of 3. When fail is False, no message box is shown
    ''' on denial or error.
    ''' </summary>
    Public Function GetDbLock(Optional ByVal lsn As String = "", Optional ByVal fail As Boolean = True) As Boolean
        Const loopLimit As Short = 3
        Dim loopCtr As Short = 0

        Dim _oldCursor As Boolean = Application.UseWaitCursor
        Try
            Application.UseWaitCursor = True
            ' Set pr bar to loop limit, then loop up to the limit.
            InitPBar(loopLimit, "Seeking Database Update Rights...")
            Dim success As Boolean = _lvu.GetDbLock(DbOwner.LockView, lsn)
            ' if success is false, try again up to the loop limit
            While Not success And loopCtr < loopLimit
                success = _lvu.GetDbLock(DbOwner.LockView, lsn)
                loopCtr += 1S
                SetPBar(loopCtr)
            End While
            ClosePBar()

            If success Then
                XLog("Success- GetDbLock for LSN: " & lsn, "", "DEBUG")
            Else
                If fail Then FormHelper.ModalMsgError("The database is currently locked against updates. Please try again later.")
                XLog("Denied - GetDbLock on LSN: " & lsn, "", "DEBUG")
            End If
            Return success
        Catch ex As Exception
            ' Closed here as well, because an exception skips the normal close at the end of the
            ' loop.
            ClosePBar()
            LogThisIDE(ex)
            If fail Then FormHelper.ModalMsgError("An error occurred while obtaining a database lock. Please try again later.")
        Finally
            ' Restores whatever wait-cursor state the caller had.
            Application.UseWaitCursor = _oldCursor
        End Try
        ' Reached only after an exception.
        Return False
    End Function

    Public Sub DropDbLock(Optional ByVal lsn As String = "")
        _lvu.DropDbLock(DbOwner.LockView, lsn)
    End Sub

    ''' <summary>
    ''' Attempt to set conn using the passed connection string
    ''' </summary>
    ''' <param name="connStr"> the dsn to use. </param>
    ''' <param name="conn"> using w/odbc object </param>
    ''' <returns> true=success, false=error </returns>
    Public Function SetConnObject(ByVal connStr As String, ByRef conn As ADOConnection) As Boolean
        Dim user As String = "", password As String = "", dbt As String = ""
        Try
            Application.UseWaitCursor = True
            ' An open connection is closed and released. A closed but non-Nothing one is simply
            ' replaced below.
            If Conn IsNot Nothing Then
                If Conn.State = ConnectionState.Open Then
                    Conn.Close()
                    Conn = Nothing
                End If
            End If
        Catch ex As Exception
            XLog("ConnectToDSN caught error in former 'On Error Resume Next' initialization: " & ex.Message, "", "DEBUG")
        End Try

        Try
            ' Set a reference to the database.
            Dim dsn As String = ""
            conn = New ADOConnection With {.ConnectionTimeout = 15}
            user = GetDatabaseUser(connStr)
            dbt = GetDatabaseType(connStr)
            ' The driver text decides the path: "*.mdb" means Access, "SQL Server" means SQL
            ' Server, and anything else throws. Every throw is caught below, shown, and yields
            ' False.
            If InStr(dbt, "*.mdb") <> 0 Then
                dbt = "Access"
                password = GetPassword()
                dsn = "DSN=" & connStr & ";UID=" & user & ";PWD=" & password
                conn.Open(dsn, Nothing, Nothing, -1)
                ' The Jet path is built from the connection's DefaultDatabase plus ".mdb" and the
                ' same password. TestOrm then only logs whether the ORM can read, without failing
                ' the connect.
                OleDbConnString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source='{0}.mdb';Jet OLEDB:Database Password={1};", conn.DefaultDatabase, password)

                lvupdate.Models.ContextSQL.OrmGlobal.ConnectionString = OleDbConnString
                TestOrm()

            ElseIf InStr(dbt, "SQL Server") <> 0 Then
                dbt = "SQL Server"
                ' A trust value of YES, in any case, skips the password. Otherwise the stored
                ' password is decoded; if it is empty, the user is asked until a non-blank one is
                ' typed or they decline, which throws.
                Dim trust As String = UCase(GetDatabaseTrust(connStr))
                If trust <> "YES" Then
                    password = GetDatabasePassword(connStr)
                    If password <> "" Then
                        password = decodeString(password)
                    End If

                    While password = ""
                        If FormHelper.ModalYesNo("DB password required. Do you wish to enter a password?") = DialogResult.Yes Then
                            Application.UseWaitCursor = False
                            password = Trim$(DorteTia.VB6Library.VB6Methods.InputBox6("Password: ", "Please enter db password", "", -1, -1))
                            Application.UseWaitCursor = True
                        Else
                            Throw New Exception("Operator failed to provide Password for DSN '" & connStr & "' database")
                        End If
                    End While
                End If

                Conn.ConnectionString = $"DSN={connStr};UID={user};PWD={password};Database={GetDatabaseName(connStr)};MultipleActiveResultSets=True"
                Conn.Open(Nothing, Nothing, Nothing, -1)

                ' A non-empty password is re-encoded and written back to the DSN settings, so a
                ' typed password is kept. The ORM then uses a SQL login; a trusted connection uses
                ' Integrated Security instead.
                If password <> "" Then
                    SetDatabasePassword(connStr, encodeString(password))
                    lvupdate.Models.ContextSQL.OrmGlobal.ConnectionString = $"Server={GetDatabaseServer(connStr)};Database={GetDatabaseName(connStr)};UID={user};PWD={password}"
                Else
                    lvupdate.Models.ContextSQL.OrmGlobal.ConnectionString = $"Server={GetDatabaseServer(connStr)};Database={GetDatabaseName(connStr)};Integrated Security=True"
                End If
            Else
                Throw New Exception("Unsupported ODBC database driver.")
            End If

            LogThisIDE($"DB: {dbt} DSN: {Conn.DefaultDatabase}", "", True, "INFO")
            Conn.CommandTimeout = 60
            Return True
        Catch ex As Exception
            FormHelper.ModalMsgError(ex)
        Finally
            ' Turns the wait cursor off rather than restoring its prior state.
            Application.UseWaitCursor = False
        End Try

        Return False
    End Function

    Public Function DateToStringForDb(ByVal [date] As Date) As String
        Return [date].ToString(UNAMBIG_DB_DATEFORMAT)
    End Function

    ''' <summary>
    ''' First throws on an empty Locks table, so an empty table is logged as a WARNING just like a
    ''' provider failure.
    ''' </summary>
    Private Sub TestOrm()
        Try
            Using ctx = New lvupdate.Models.ContextSQL.ContextSql
                Dim t = ctx.Locks.First()
            End Using
            LogThisIDE("JetEntityFrameworkProvider works.", "", True, "INFO")
        Catch ex As Exception
            LogThisIDE(ex.Message, "", True, "WARNING")
        End Try
    End Sub

End Module
