' Temperature readings arrive as hex strings of four characters per reading. The logger trims
' them, merges them into one log (filling short gaps by interpolation and dropping overlapping
' readings), and then writes a TempLog row. The Db module picks a connection route from the INI
' DSN, or a test connection string when testing, and sets per-database date and time settings. It
' also builds comma-separated column and value lists for hand-written SQL. Db.InitDbParams must
' run before DateToStringForDb, because the date format it uses starts empty. A reflection-based
' OleDb CRUD base class and a keyed AccessRight entity complete the data layer.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports CA = DorteTia.VB6Library
Imports DorteTia.VB6Library.VB6Methods
Imports DorteTia.LightODBC
Imports ZenteBex.lvSysParamUtil
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

Partial Public Module modAuditProcessing

    Partial Private Class TemperatureLogger

        ''' <summary>
        ''' Appends newData to TempData only when it continues the current log; False tells the
        ''' caller to start a new log. m is the gap from the last stored reading to the new first
        ''' reading. Exactly one period means a plain append. Any runtime error, including a zero
        ''' RdgPeriod in the integer division, jumps to the handler, which logs it and falls out
        ''' returning the default False.
        ''' </summary>
        Private Function MergeNewTempData(newData As String, newFRT As Date) As Boolean
            Dim p As String

            Dim n As Short, m As Long

            p = newData
            On Error GoTo haveerrorL

            ' An empty log takes the new chunk as is, and its first reading time becomes the log's
            ' start.
            If TempData = "" Then
                TempData = newData
                FirstRdgTime = newFRT
            Else
                m = DateDiff(DateInterval.Minute, LastReadingTime, newFRT)
                If m <> RdgPeriod Then

                    ' A gap above three periods, or one that is not a whole number of periods, is
                    ' refused. With RdgPeriod 10, m = 25 fails the whole-multiple test and m = 40
                    ' fails the size test.
                    If Abs6(m) > (RdgPeriod * 3) _
                            OrElse (m \ RdgPeriod) <> (m / RdgPeriod) Then
                        ' I don't think I can interpolate through this sized
                        ' gap, so start another log.
                        Return False
                    End If

                    If m > RdgPeriod Then
                        n = m
                        ' idx counts the missing readings. For m = 30 and RdgPeriod 10 there are 3
                        ' steps, so idx starts at 2 and two readings get inserted.
                        Dim idx As Short = m \ RdgPeriod - 1
                        Dim firstRdg As String = Left(p, 4)
                        Do While n > RdgPeriod
                            ' Each new reading comes from the last stored reading and the first
                            ' new reading, weighted by idx over the step count. It is prepended,
                            ' so for m = 30 the weight 2/3 is built first and the weight 1/3 then
                            ' lands in front of it, next to the old data.
                            p = InterpRevHex(Right(TempData, 4), firstRdg, idx / (m \ RdgPeriod)) & p
                            n = n - RdgPeriod
                            idx = idx - 1
                        Loop

                    ElseIf m < RdgPeriod Then
                        n = m
                        ' A short or negative gap means the chunk overlaps stored readings, and
                        ' they are dropped from its front. With RdgPeriod 10, m = 0 drops one
                        ' reading and m = -10 drops two. The p <> "" test stops the loop once the
                        ' chunk is used up.
                        Do While n < RdgPeriod And p <> ""
                            p = Mid(p, 5)
                            n = n + RdgPeriod
                        Loop
                    End If
                End If
                TempData = TempData & p
            End If
            Return True
haveerrorL:

            ErrLog(Err.Number, Err.Description, "MergeNewTempLog")

        End Function

        ''' <summary>
        ''' RdgPeriod must already be set, because it converts the count of skipped leading readings
        ''' into minutes.
        ''' </summary>
        Private Sub ParseData(rawData As String, rawFRT As Date, ByRef newData As String, ByRef newFRT As Date)

            ' parses off any leading 0000 bytes from data, and parses data to
            ' correctly represent FRT

            Dim beginningZeros As Short = 0
            ' The first four characters are a header and are never treated as readings.
            newData = Mid(rawData, 5)
            ' The length guard stops once fewer than four characters remain, so an all-zero chunk
            ' ends empty.
            Do While newData.Length > 3 AndAlso Left(newData, 4) = "0000"
                beginningZeros += 1
                newData = Mid(newData, 5)
            Loop

            Do While newData.Length > 3 AndAlso Right(newData, 4) = "0000"
                newData = Left(newData, Len6(newData) - 4)
            Loop

            If beginningZeros > 0 Then
                ' Each dropped leading reading moves the first reading time forward one period.
                ' Three zeros at RdgPeriod 5 shift it by 15 minutes.
                newFRT = DateAdd(DateInterval.Minute, CDbl(RdgPeriod * beginningZeros), rawFRT)
            Else
                newFRT = rawFRT
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds a full timestamp from a one-byte counter. preciseTime works in seconds since
        ''' 2000-01-01, and the result is then moved by TzOffset.
        ''' </summary>
        Private Function GetRawFRT(sHexByte As String, datWhen As Date) As Date
            Dim r As Integer

            r = preciseTime(DateDiff(DateInterval.Second, CDate("2000-1-1"), datWhen), GetRevHexVal(sHexByte))

            GetRawFRT = GetTimeFromUtcWithAppliedOffset(DateAdd(DateInterval.Second, CDbl(r), CDate("2000-1-1")), TzOffset)
        End Function

        ''' <summary>
        ''' Works in 15-second ticks. It keeps the high part of the tick count of baseTime, swaps
        ''' its low byte for subTime, and steps back 256 ticks if that lands after baseTime.
        ''' Example: baseTime 15000 is 1000 ticks, and 1000\256*256 = 768. 768 + 250 = 1018, which
        ''' is past 1000, so it becomes 762 ticks, or 11430 seconds.
        ''' </summary>
        Private Function preciseTime(baseTime As Integer, subTime As Short) As Integer
            preciseTime = baseTime

            preciseTime \= 15
            preciseTime \= 256
            preciseTime *= 256
            preciseTime += subTime

            If preciseTime > (baseTime \ 15) Then
                preciseTime -= 256
            End If
            preciseTime *= 15
        End Function

        Private Function DataTooLong() As Boolean
            ' Counts readings at four characters each, so the log is too long after 2000 readings
            ' (8000 characters).
            Return (TempData.Length \ 4) > 2000
        End Function

        Private Function GetDataRdgPeriod(str As String) As Short

            ' Longer strings carry the period in their second byte, divided by 4. A byte of 28 hex
            ' (40) gives 10, and CShort rounds any fraction.
            If (str.Length > 8) Then
                GetDataRdgPeriod = CShort((Val("&H" & Mid(str, 3, 2))) / 4)

            Else
                Dim v As Single


                ' Shorter strings carry one value in characters 5 to 8, scaled by 1/100. Outside
                ' HiLimit to LowLimit it selects OutPeriod, and inside (limits included) it
                ' selects InPeriod.
                v = CSng(GetRevHexVal(Mid(str, 5, 4)) / 100)

                If (v > HiLimit) Or (v < LowLimit) Then
                    GetDataRdgPeriod = OutPeriod
                Else
                    GetDataRdgPeriod = InPeriod
                End If
            End If
        End Function

        Private Sub InsertTempLog()
            Dim cmd As String
            Try
                ' LSN and TempData get their single quotes doubled. The numbers go in unquoted,
                ' and the dates use the format chosen by Db.InitDbParams.
                If HasData Then
                    cmd = String.Format(
                        "INSERT INTO TempLog (LockSN,HighLimitK,LowLimitK,RdgPeriod,inPeriod,outPeriod,TempAlarm,FirstRdgTime,LastRdgTime,Readings)" &
                        " VALUES('{0}',{1},{2},{3},{4},{5},{6},'{7}','{8}','{9}')",
                        Replace(LSN, "'", "''"), HiLimit, LowLimit, RdgPeriod, InPeriod, OutPeriod, TempAlarm,
                        Db.DateToStringForDb(FirstRdgTime), Db.DateToStringForDb(LastReadingTime), Replace(TempData, "'", "''"))
                    ' The buffer is cleared before the write runs. ExecuteSqlNonQuery logs its own
                    ' failures without throwing, so a failed insert still leaves the logger empty.
                    RdgPeriod = 0
                    TempData = ""
                    Call Db.ExecuteSqlNonQuery(cmd)
                End If
            Catch ex As Exception
                LogThisIDE_LVU(ex)
            End Try

        End Sub

    End Class

    Private Structure FcUserCredFormat
        Public BitLengths As List(Of Integer)
        Public ProxCardTypes As List(Of ProxCardType)
        Public zCreds As List(Of zCredToTest)
    End Structure

    ''' <summary>
    ''' Each of the two fields named here is given as a start bit and a bit length within the card
    ''' data.
    ''' </summary>
    Private Structure ProxCardMask
        Public FCStartBit As Short
        Public FCLength As Short
        Public CardNumStartBit As Short
        Public CardNumLength As Short
    End Structure

    Private Structure ProxCardType
        Public CardFormat As IxlaLix.Prox.ProxCardFormat
        Public Mask As ProxCardMask
    End Structure

    Private Structure zCredToTest
        Public theMask As ProxCardMask
        Public facilityCode As Integer
        Public FCUzCred As String
    End Structure

End Module

''' <summary>
''' LastDsn starts as None, so the first InitDbParams call always applies settings without logging a
''' DSN switch.
''' </summary>
Public Module Db
    Public Const None As String = "None"
    Public LastDsn As String = None
    Public TimeFunction As String = ""
    Public UnambigDbDateformat As String = ""

    ''' <summary>
    ''' Opens a fresh connection for each call. On any exception it logs and falls through,
    ''' returning Nothing.
    ''' </summary>
    Public Function ExecuteSqlRS(sql As String) As ADORecordset
        Try
            Using cn = GetNewDbConn()
                Dim ret = cn.Execute(sql)
                cn.Close()
                Return ret
            End Using
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Function

    ''' <summary>
    ''' In test mode it runs through SqlClient with the test connection string, and otherwise
    ''' through ODBC on the wrapped connection. Errors are logged and swallowed, so callers get no
    ''' failure signal.
    ''' </summary>
    Public Sub ExecuteSqlNonQuery(sql As String)
        Try
            If Models.ContextSQL.OrmGlobal.IsTesting Then
                Using cn As New SqlClient.SqlConnection(Models.ContextSQL.OrmGlobal.ConnectionString)
                    cn.Open()
                    Using cmd = New SqlClient.SqlCommand(sql, cn)
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Else
                Using cn = GetNewDbConn()
                    Using cmd = New Odbc.OdbcCommand(sql, cn.OdbcConnection)
                        cmd.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using
            End If
        Catch ex As Exception
            LogThisIDE_LVU(ex)
        End Try
    End Sub

    Public Function GetNewDbConn() As ADOConnection

        Dim cn As ADOConnection
        Try

            ' Test mode skips all INI lookups and opens the test connection string directly.
            If Models.ContextSQL.OrmGlobal.IsTesting Then
                cn = New ADOConnection(ADOLibraryKind.Custom, Models.ContextSQL.OrmGlobal.ConnectionString)
                cn.Open()
                Return cn

            End If

            Dim dsn As String
            Dim uid As String
            Dim ucode As String
            dsn = clsSysParamUtil.GetIni("DSN", "")

            uid = clsSysParamUtil.GetDatabaseUser(dsn)

            ucode = ""

            Dim cs As String = ""
            If Db.IsAccessDb Then
                ucode = "<ACCESS_DB_PASSWORD>"
                cs = String.Format("DSN={0};UID={1};PWD={2}", dsn, uid, ucode)
            ElseIf Db.IsSqlServerDb Then
                ' A trusted SQL Server DSN leaves the password empty. Otherwise a stored password
                ' is required; it is decoded first, and a missing one aborts the connection.
                If clsSysParamUtil.GetDatabaseTrust(dsn).ToUpper <> "YES" Then
                    ucode = clsSysParamUtil.GetDatabasePassword(dsn)
                    If ucode <> "" Then
                        ucode = LvuUtility.decodeString(ucode)
                    Else
                        Throw New Exception("Missing user password for DB.")
                    End If
                End If
                cs = String.Format("DSN={0};UID={1};PWD={2};Database={3}", dsn, uid, ucode, clsSysParamUtil.GetDatabaseName(dsn))
            Else
                Throw New Exception("Unsupported database.")
            End If
            cn = New ADOConnection() With {
                .ConnectionTimeout = 15,
                .ConnectionString = cs,
                .CommandTimeout = 120 'default 30
            }

            cn.Open()
            Return cn

        Catch ex As Exception
            LogThisIDE_LVU(ex)
            Throw

        Finally
            ' The Finally runs on every path, including the early test-mode return.
            SaveLog()
        End Try


    End Function

    Public Function IsAccessDb() As Boolean
        ' Both type checks re-read the INI DSN on each call and look for a substring in its driver
        ' type, so both can be False.
        Return InStr(clsSysParamUtil.GetDatabaseType(clsSysParamUtil.GetIni("DSN", "")), "*.mdb") <> 0
    End Function

    Public Function IsSqlServerDb() As Boolean
        Return InStr(clsSysParamUtil.GetDatabaseType(clsSysParamUtil.GetIni("DSN", "")), "SQL Server") <> 0
    End Function
    Public Sub InitDbParams()

        Dim DSN As String
        DSN = clsSysParamUtil.GetIni("DSN", "")

        Dim s As String = CientOrServer & " v" & clsUpdate.GetVersionString & " "

        ' Settings change only when the DSN differs from the last one applied. Any type other than
        ' SQL Server gets the Access time function and date format.
        If DSN <> LastDsn Then
            If LastDsn <> None Then
                LogThisIDE_LVU("DSN switch " & LastDsn & " -> " & DSN, False)
            End If
            If Db.IsSqlServerDb Then
                LogThisIDE_LVU(s & "SQL Server", False)
                TimeFunction = "GETDATE()"
                UnambigDbDateformat = "yyyyMMdd HH:mm:ss"
            Else
                LogThisIDE_LVU(s & "MS Access", False)
                TimeFunction = "NOW()"
                UnambigDbDateformat = "yyyy-MM-dd HH:mm:ss"
            End If
            LastDsn = DSN
        End If

    End Sub

    ''' <summary>
    ''' Uses the format set by InitDbParams, so that must run first.
    ''' </summary>
    Public Function DateToStringForDb(datIn As Date) As String
        Return datIn.ToString(UnambigDbDateformat)
    End Function

    ''' <summary>
    ''' Insert mode builds matching lists: names in vals and values in sqlVals. Calls for A=1 then
    ''' B=2 give "A,B" and "1,2". Update mode builds "A=1,B=2" in vals and leaves sqlVals unchanged.
    ''' </summary>
    Private Sub FinishAddColVal(col As String,
            formatted As String,
            insert As Boolean,
            ByRef vals As String,
            ByRef sqlVals As String)

        If insert Then
            If vals = "" Then
                vals = col
            Else
                vals = vals & "," & col
            End If
            If sqlVals = "" Then
                sqlVals = formatted
            Else
                sqlVals = sqlVals & "," & formatted
            End If
        Else
            If vals = "" Then
                vals = col & "=" & formatted
            Else
                vals = vals & "," & col & "=" & formatted
            End If
        End If
    End Sub

    Public Sub AddColValForInsertUpdate(col As String,
        val As Long,
        insert As Boolean,
        ByRef vals As String,
        ByRef sqlVals As String)
        ' With Option Strict Off the Long is converted to its plain decimal text.
        FinishAddColVal(col, val, insert, vals, sqlVals)

    End Sub
    Public Sub AddColValForInsertUpdate(col As String,
        colVal As Boolean,
        insert As Boolean,
        ByRef vals As String,
        ByRef sqlVals As String)
        Dim s As String
        ' SQL Server gets the text 'True' or 'False' in quotes, while Access gets the bare words
        ' True or False.
        If Db.IsSqlServerDb Then
            s = "'" & colVal & "'"
        Else
            s = colVal
        End If
        FinishAddColVal(col, s, insert, vals, sqlVals)

    End Sub

    Public Sub AddColValForInsertUpdate(col As String,
        colVal As Date,
        insert As Boolean,
        ByRef vals As String,
        ByRef sqlVals As String)
        FinishAddColVal(col, "'" & DateToStringForDb(colVal) & "'", insert, vals, sqlVals)

    End Sub

    Public Sub AddColValForInsertUpdate(col As String,
        colVal As String,
        insert As Boolean,
        ByRef vals As String,
        ByRef sqlVals As String)
        ' Single quotes are doubled so that the value stays one SQL string literal.
        FinishAddColVal(col, "'" & Replace(colVal, "'", "''") & "'", insert, vals, sqlVals)

    End Sub

End Module

Namespace Models.ContextAccess
    ''' <summary>
    ''' Maps every public property of TEntity to a column of the same name. The tableName field is
    ''' never assigned; each method takes the table name as an argument instead.
    ''' </summary>
    Public MustInherit Class AccessEntityBase(Of TEntity)
        Private ReadOnly connectionString As String
        Private ReadOnly tableName As String
        Public Sub New(connectionString As String)
            Me.connectionString = connectionString
        End Sub


        Public Sub Insert(tableName As String, entity As TEntity)
            Dim properties = GetType(TEntity).GetProperties()
            Dim columnNames = String.Join(", ", properties.Select(Function(p) p.Name))
            ' OleDb parameters bind by position. The parameters are added by walking the same
            ' property array that built the SQL, which keeps them in step.
            Dim parameterNames = String.Join(", ", properties.Select(Function(p) $"@{p.Name}"))
            Dim sql = $"INSERT INTO {tableName} ({columnNames}) VALUES ({parameterNames})"

            Using connection = New OleDb.OleDbConnection(connectionString)
                connection.Open()

                Using command = New OleDb.OleDbCommand(sql, connection)
                    For Each propertyInfo In properties
                        command.Parameters.Add(CreateOleDbParameter(propertyInfo, entity))
                    Next propertyInfo

                    command.ExecuteNonQuery()
                End Using

            End Using

        End Sub

        Public Sub Update(tableName As String, entity As TEntity, whereClause As String)
            Dim properties = GetType(TEntity).GetProperties()
            ' Every property is written, key columns included. whereClause is inserted into the
            ' SQL as given, and only the SET values are parameters.
            Dim values = String.Join(", ", properties.Select(Function(p) $"{p.Name} = @{p.Name}"))
            Dim sql = $"UPDATE {tableName} SET {values} WHERE {whereClause}"

            Using connection = New OleDb.OleDbConnection(connectionString)
                connection.Open()
                Using command = New OleDb.OleDbCommand(sql, connection)
                    For Each propertyInfo In properties
                        command.Parameters.Add(CreateOleDbParameter(propertyInfo, entity))
                    Next propertyInfo

                    command.ExecuteNonQuery()
                End Using
            End Using

        End Sub

        Public Sub Delete(tableName As String, whereClause As String)
            Dim sql = $"DELETE FROM {tableName} WHERE {whereClause}"

            Using connection = New OleDb.OleDbConnection(connectionString)
                connection.Open()
                Using command = New OleDb.OleDbCommand(sql, connection)
                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' map is called once per row while the reader sits on that row, and its results keep the
        ''' row order.
        ''' </summary>
        Public Function SelectAll(tableName As String, map As Func(Of OleDb.OleDbDataReader, TEntity)) As List(Of TEntity)
            Dim sql = $"SELECT * FROM {tableName}"
            Dim entities As New List(Of TEntity)

            Using connection = New OleDb.OleDbConnection(connectionString)
                connection.Open()

                Using command = New OleDb.OleDbCommand(sql, connection)
                    Using reader As OleDb.OleDbDataReader = command.ExecuteReader()
                        While (reader.Read())
                            entities.Add(map.Invoke(reader))
                        End While
                    End Using
                End Using

            End Using
            Return entities
        End Function

        ''' <summary>
        ''' Runs the same unfiltered query as SelectAll and returns every row, not just the first.
        ''' </summary>
        Public Function SelectFirstOrNothing(tableName As String, map As Func(Of OleDb.OleDbDataReader, TEntity)) As List(Of TEntity)
            Dim sql = $"SELECT * FROM {tableName}"
            Dim entities As New List(Of TEntity)

            Using connection = New OleDb.OleDbConnection(connectionString)
                connection.Open()

                Using command = New OleDb.OleDbCommand(sql, connection)
                    Using reader As OleDb.OleDbDataReader = command.ExecuteReader()
                        While (reader.Read())
                            entities.Add(map.Invoke(reader))
                        End While
                    End Using
                End Using

            End Using
            Return entities
        End Function

        Private Function CreateOleDbParameter(propertyInfo As Reflection.PropertyInfo, entity As TEntity) As OleDb.OleDbParameter
            ' A property holding Nothing is sent as DBNull.
            Return New OleDb.OleDbParameter($"@{propertyInfo.Name}", If(propertyInfo.GetValue(entity, Nothing), DBNull.Value))
        End Function
    End Class

End Namespace

Namespace Models.ContextSQL
    ''' <summary>
    ''' The Col constants give the column names of four of the properties.
    ''' </summary>
    Public Class AccessRight
        Public Const ColChanged As String = "Changed"
        Public Const ColCompleted As String = "Completed"
        Public Const ColDeleted As String = "Deleted"
        Public Const ColLatchId As String = "LatchID"

        Private _UserID As Integer
        ''' <summary>
        ''' UserID and LatchID together form the key, in that column order. Neither is generated by
        ''' the database, so both must be set before inserting.
        ''' </summary>
        <Key>
        <Column(Order:=0)>
        <DatabaseGenerated(DatabaseGeneratedOption.None)>
        Public Property UserID() As Integer
            Get
                Return _UserID
            End Get
            Set(ByVal value As Integer)
                _UserID = value
            End Set
        End Property

        Private _LatchID As Integer
        <Key>
        <Column(Order:=1)>
        <DatabaseGenerated(DatabaseGeneratedOption.None)>
        Public Property LatchID() As Integer
            Get
                Return _LatchID
            End Get
            Set(ByVal value As Integer)
                _LatchID = value
            End Set
        End Property

        Private _LockSN As String
        ''' <summary>
        ''' LockSN must be present and may hold at most 50 characters.
        ''' </summary>
        <Required>
        <StringLength(50)>
        Public Property LockSN() As String
            Get
                Return _LockSN
            End Get
            Set(ByVal value As String)
                _LockSN = value
            End Set
        End Property

        Private _SlotNum As Integer
        Public Property SlotNum() As Integer
            Get
                Return _SlotNum
            End Get
            Set(ByVal value As Integer)
                _SlotNum = value
            End Set
        End Property

        Private _Deleted As Boolean
        Public Property Deleted() As Boolean
            Get
                Return _Deleted
            End Get
            Set(ByVal value As Boolean)
                _Deleted = value
            End Set
        End Property

        Private _Completed As Boolean
        Public Property Completed() As Boolean
            Get
                Return _Completed
            End Get
            Set(ByVal value As Boolean)
                _Completed = value
            End Set
        End Property

        Private _Changed As Boolean
        Public Property Changed() As Boolean
            Get
                Return _Changed
            End Get
            Set(ByVal value As Boolean)
                _Changed = value
            End Set
        End Property

        Private _Latch As Latch
        ''' <summary>
        ''' Latch and Lock are related entities rather than columns. They are Overridable, so a
        ''' derived type can supply them.
        ''' </summary>
        Public Overridable Property Latch() As Latch
            Get
                Return _Latch
            End Get
            Set(ByVal value As Latch)
                _Latch = value
            End Set
        End Property

        Private _Lock As Lock
        Public Overridable Property [Lock]() As Lock
            Get
                Return _Lock
            End Get
            Set(ByVal value As Lock)
                _Lock = value
            End Set
        End Property
    End Class
End Namespace
