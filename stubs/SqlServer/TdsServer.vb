' Stands in for Microsoft SQL Server: listens on 127.0.0.1, speaks the TDS protocol that
' System.Data.SqlClient (and FreeTDS's ODBC driver) uses, and hands each statement to MariaDB
' through MySqlConnector after TSql.Rewrite has turned the T-SQL into MariaDB's dialect.
' Start: mono SqlServer.exe <port> [MariaDB server[:port]]

Public Module Program
    Public MariaDbHost As String = "127.0.0.1"
    Public MariaDbPort As Integer = 3306
    Public Trace As Boolean = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") = "1"

    Public Sub Main(args As String())
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 1433)
        If args.Length > 1 Then
            Dim p = args(1).Split(":"c)
            MariaDbHost = p(0)
            If p.Length > 1 Then MariaDbPort = Integer.Parse(p(1))
        End If
        Start(port)
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port & " (MariaDB at " & MariaDbHost & ":" & MariaDbPort & ")")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Listens on 127.0.0.1:port (0 takes a free one) and serves each client on a thread of its own.</summary>
    Public Function Start(port As Integer) As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim accept As New Thread(Sub()
                                     Do
                                         Dim client = listener.AcceptTcpClient()
                                         Dim t As New Thread(Sub() Call New TdsSession(client).Run()) With {.IsBackground = True}
                                         t.Start()
                                     Loop
                                 End Sub) With {.IsBackground = True}
        accept.Start()
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function
End Module

''' <summary>One client connection: reads TDS messages, answers them with token streams.</summary>
Public Class TdsSession
    Private ReadOnly client As TcpClient
    Private ReadOnly net As NetworkStream
    Private db As MySqlConnection
    Private packetSize As Integer = 4096
    Private outBuf As New MemoryStream()
    Private dbName As String = ""
    Private tranId As Long = 0
    Private bulkTable As String
    Private inTran As Boolean
    Private wide, bits As HashSet(Of String)   ' see WideColumns
    Private ReadOnly bitColumns As New HashSet(Of String)
    Private ReadOnly prepared As New Dictionary(Of Integer, String())
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(1252)

    Public Sub New(c As TcpClient)
        client = c
        client.NoDelay = True
        net = c.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(msg) Then Exit Do
                    Case &H1 : Batch(Encoding.Unicode.GetString(msg, HeadersLength(msg), msg.Length - HeadersLength(msg)))
                    Case &H3 : Rpc(msg)
                    Case &HE : TransactionRequest(msg)
                    Case &H7 : BulkLoad(msg)
                    Case &H6 : WriteDone(&HFD, &H20, 0, 0) : Flush()
                    Case Else : Throw New InvalidDataException("TDS message type " & type)
                End Select
            Loop
        Catch ex As Exception
            If Trace Then Console.Error.WriteLine("session ended: " & ex.ToString())
        Finally
            If db IsNot Nothing Then db.Dispose()
            client.Close()
        End Try
    End Sub

#Region "Packets"
    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim body As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFull(header, 8) Then Return Nothing
            type = header(0)
            Dim len = (CInt(header(2)) << 8) Or header(3)
            Dim data(len - 9) As Byte
            If Not ReadFull(data, len - 8) Then Return Nothing
            body.Write(data, 0, data.Length)
            If (header(1) And 1) <> 0 Then Exit Do
        Loop
        Return body.ToArray()
    End Function

    Private Function ReadFull(buf As Byte(), count As Integer) As Boolean
        Dim got = 0
        While got < count
            Dim n = net.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends what was written to outBuf as one tabular-result message.</summary>
    Private Sub Flush()
        Dim data = outBuf.ToArray()
        If Trace Then Console.Error.WriteLine("  <= " & BitConverter.ToString(data, 0, Math.Min(300, data.Length)))
        outBuf = New MemoryStream()
        Dim pos = 0, id = 1
        Do
            Dim chunk = Math.Min(packetSize - 8, data.Length - pos)
            Dim last = pos + chunk >= data.Length
            Dim pkt(chunk + 7) As Byte
            pkt(0) = 4 : pkt(1) = If(last, CByte(1), CByte(0))
            pkt(2) = CByte((chunk + 8) >> 8) : pkt(3) = CByte((chunk + 8) And &HFF)
            pkt(6) = CByte(id And &HFF)
            Array.Copy(data, pos, pkt, 8, chunk)
            net.Write(pkt, 0, pkt.Length)
            pos += chunk : id += 1
            If last Then Exit Do
        Loop
    End Sub

    Private Sub W(ParamArray b As Byte())
        outBuf.Write(b, 0, b.Length)
    End Sub
    Private Sub W16(v As Integer)
        W(CByte(v And &HFF), CByte((v >> 8) And &HFF))
    End Sub
    Private Sub W32(v As Integer)
        W(BitConverter.GetBytes(v))
    End Sub
    Private Sub W64(v As Long)
        W(BitConverter.GetBytes(v))
    End Sub
    Private Sub WBVar(s As String)  ' B_VARCHAR
        W(CByte(s.Length)) : W(Encoding.Unicode.GetBytes(s))
    End Sub
    Private Sub WUSVar(s As String) ' US_VARCHAR
        W16(s.Length) : W(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Shared Function HeadersLength(msg As Byte()) As Integer
        Return BitConverter.ToInt32(msg, 0)
    End Function
#End Region

#Region "Login"
    Private Sub PreLogin()
        ' VERSION, ENCRYPTION = not supported, INSTOPT, THREADID, MARS off.
        Dim opts As Byte()() = {New Byte() {11, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim offset = opts.Length * 5 + 1
        For i = 0 To opts.Length - 1
            W(CByte(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(opts(i).Length))
            offset += opts(i).Length
        Next
        W(&HFF)
        For Each o In opts : W(o) : Next
        Flush()
    End Sub

    Private Function Login(msg As Byte()) As Boolean
        Dim field = Function(pos As Integer) Encoding.Unicode.GetString(msg, BitConverter.ToUInt16(msg, pos), BitConverter.ToUInt16(msg, pos + 2) * 2)
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(msg, 8)))
        Dim user = field(40)
        Dim pwBytes = Encoding.Unicode.GetBytes(field(44))
        For i = 0 To pwBytes.Length - 1
            Dim b = pwBytes(i) Xor &HA5
            pwBytes(i) = CByte(((b << 4) Or (b >> 4)) And &HFF)
        Next
        dbName = field(68)
        If dbName.Equals("master", StringComparison.OrdinalIgnoreCase) Then dbName = ""   ' MariaDB has no master: no default database
        Try
            Dim csb As New MySqlConnectionStringBuilder With {
                .Server = MariaDbHost, .Port = CUInt(MariaDbPort), .UserID = user,
                .Password = Encoding.Unicode.GetString(pwBytes), .Database = dbName,
                .AllowUserVariables = True, .ConvertZeroDateTime = True, .SslMode = MySqlSslMode.None,
                .CharacterSet = "utf8mb4", .Pooling = False}
            db = New MySqlConnection(csb.ConnectionString)
            db.Open()
            If dbName = "" Then dbName = "master"
            Using c As New MySqlCommand("SET SESSION sql_mode='ANSI_QUOTES,NO_ENGINE_SUBSTITUTION,NO_AUTO_VALUE_ON_ZERO'", db)
                c.ExecuteNonQuery()
            End Using
        Catch ex As MySqlException
            Dim num = If(ex.ErrorCode = MySqlErrorCode.UnknownDatabase, 4060, 18456)
            WriteError(num, If(num = 4060, "Cannot open database """ & dbName & """ requested by the login. The login failed.", "Login failed for user '" & user & "'."), 14)
            WriteDone(&HFD, 2, 0, 0)
            Flush()
            Return False
        End Try
        EnvChange(1, dbName, "master")
        W(&HE3) : W16(3 + Collation.Length) : W(7, CByte(Collation.Length)) : W(Collation) : W(0)
        EnvChange(4, packetSize.ToString(), "4096")
        Dim prog = "Microsoft SQL Server"
        W(&HAD) : W16(1 + 4 + 1 + prog.Length * 2 + 4) : W(1) : W(&H74, 0, 0, 4) : WBVar(prog) : W(11, 0, &H13, &H88)
        WriteDone(&HFD, 0, 0, 0)
        Flush()
        Return True
    End Function

    Private Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        W(&HE3) : W16(3 + 2 * (newValue.Length + oldValue.Length)) : W(type) : WBVar(newValue) : WBVar(oldValue)
    End Sub
#End Region

#Region "Tokens"
    Private Sub WriteDone(token As Byte, status As Integer, curCmd As Integer, count As Long)
        If token = &HFF Then status = status Or 1   ' more follows a DONEINPROC: at least the DONEPROC
        W(token) : W16(status) : W16(curCmd) : W64(count)
    End Sub

    Private Sub WriteError(number As Integer, text As String, Optional severity As Byte = 16)
        Dim len = 4 + 1 + 1 + 2 + text.Length * 2 + 1 + 1 + 4
        W(&HAA) : W16(len) : W32(number) : W(1, severity) : WUSVar(text) : W(0) : W(0) : W32(1)
    End Sub

    ''' <summary>A MariaDB error, told with SQL Server's number where the program's code meets it.</summary>
    Private Sub WriteDbError(ex As Exception)
        Dim num = 50000
        Dim my = TryCast(ex, MySqlException)
        If my IsNot Nothing Then
            Select Case my.ErrorCode
                Case MySqlErrorCode.NoSuchTable : num = 208
                Case MySqlErrorCode.BadFieldError : num = 207
                Case MySqlErrorCode.DuplicateKeyEntry : num = 2627
                Case MySqlErrorCode.ParseError : num = 102
                Case MySqlErrorCode.TableExists : num = 2714
                Case MySqlErrorCode.NoReferencedRow2, MySqlErrorCode.RowIsReferenced2 : num = 547
                Case MySqlErrorCode.ColumnCannotBeNull : num = 515
                Case MySqlErrorCode.DataTooLong : num = 8152
            End Select
        End If
        WriteError(num, ex.Message)
    End Sub

    Private Class Col
        Public Name As String, Tds As Byte, Size As Integer, Prec As Byte, Scale As Byte, Identity As Boolean
        Public Nullable As Boolean = True
    End Class

    ''' <summary>The fixed-length types (bit, tinyint ... bigint, real, float, datetime) in which SQL
    ''' Server sends a NOT NULL column: no length in the metadata or before a value.</summary>
    Private Shared ReadOnly FixedTypes As Byte() = {&H32, &H30, &H34, &H38, &H7F, &H3B, &H3E, &H3D}

    ''' <summary>Picks the SQL Server type that the client expects for each MariaDB column.</summary>
    Private Function Describe(r As MySqlDataReader, rows As List(Of Object())) As List(Of Col)
        Dim cols As New List(Of Col)
        Dim schema = r.GetSchemaTable()
        For i = 0 To r.FieldCount - 1
            Dim s = schema.Rows(i)
            Dim t = r.GetFieldType(i)
            Dim c As New Col With {.Name = r.GetName(i), .Identity = s("IsAutoIncrement") IsNot DBNull.Value AndAlso CBool(s("IsAutoIncrement"))}, k = i
            Dim computed = Not If(wide, New HashSet(Of String)).Contains((s("BaseTableName").ToString() & "." & s("BaseColumnName").ToString()).ToLowerInvariant())
            If computed AndAlso (t Is GetType(Long) OrElse t Is GetType(ULong) OrElse (t Is GetType(Decimal) AndAlso CInt(If(IsDBNull(s("NumericScale")), 0, s("NumericScale"))) = 0)) AndAlso
               rows.All(Function(row) IsDBNull(row(k)) OrElse (CDec(row(k)) >= Integer.MinValue AndAlso CDec(row(k)) <= Integer.MaxValue)) Then
                t = GetType(Integer)   ' COUNT, SUM and casts of int columns are int in SQL Server
            End If
            If computed AndAlso bitColumns.Contains(c.Name) Then t = GetType(Boolean)
            Select Case True
                Case t Is GetType(Boolean), t Is GetType(SByte) : c.Tds = &H68 : c.Size = 1   ' signed tinyint: a bit column through UNION or CASE
                Case t Is GetType(Byte) : c.Tds = &H26 : c.Size = 1
                Case t Is GetType(Short) : c.Tds = &H26 : c.Size = 2
                Case t Is GetType(Integer), t Is GetType(UShort) : c.Tds = &H26 : c.Size = 4
                Case t Is GetType(Long), t Is GetType(UInteger), t Is GetType(ULong) : c.Tds = &H26 : c.Size = 8
                Case t Is GetType(Double) : c.Tds = &H6D : c.Size = 8
                Case t Is GetType(Single) : c.Tds = &H6D : c.Size = 4
                Case t Is GetType(Decimal)
                    c.Tds = &H6A : c.Size = 17 : c.Prec = 38
                    c.Scale = CByte(Math.Min(38, CInt(If(IsDBNull(s("NumericScale")), 0, s("NumericScale")))))
                Case t Is GetType(DateTime) : c.Tds = &H6F : c.Size = 8
                Case t Is GetType(Guid) : c.Tds = &H24 : c.Size = 16
                Case t Is GetType(Byte())
                    c.Tds = &HA5 : c.Size = CInt(Math.Min(CLng(s("ColumnSize")), Integer.MaxValue))
                    If c.Size <= 0 OrElse c.Size > 8000 Then c.Size = -1
                Case Else
                    c.Tds = &HE7 : c.Size = CInt(Math.Min(CLng(s("ColumnSize")), Integer.MaxValue))
                    If c.Size <= 0 OrElse c.Size > 4000 Then c.Size = -1
            End Select
            ' A NOT NULL column goes in its fixed-length type, as SQL Server sends it, so the client
            ' reads it as not nullable (a command builder leaves a column the row has no value for out
            ' of its INSERT, and the column's default applies).
            c.Nullable = IsDBNull(s("AllowDBNull")) OrElse CBool(s("AllowDBNull")) OrElse rows.Any(Function(row) IsDBNull(row(k)))
            If Not c.Nullable Then
                Select Case c.Tds
                    Case &H68 : c.Tds = &H32
                    Case &H26 : c.Tds = If(c.Size = 1, &H30, If(c.Size = 2, &H34, If(c.Size = 4, &H38, &H7F)))
                    Case &H6D : c.Tds = If(c.Size = 4, &H3B, &H3E)
                    Case &H6F : c.Tds = &H3D
                End Select
            End If
            cols.Add(c)
        Next
        Return cols
    End Function

    ''' <summary>bigint and whole-number decimal columns of the database's tables; other such values are int in SQL Server.</summary>
    Private Function WideColumns() As HashSet(Of String)
        If wide Is Nothing Then
            wide = New HashSet(Of String) : bits = New HashSet(Of String)
            Using cmd As New MySqlCommand("SELECT LOWER(TABLE_NAME), LOWER(COLUMN_NAME), COLUMN_TYPE = 'tinyint(1)' FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND (DATA_TYPE = 'bigint' OR (DATA_TYPE = 'decimal' AND NUMERIC_SCALE = 0) OR COLUMN_TYPE = 'tinyint(1)')", db), r = cmd.ExecuteReader()
                While r.Read()
                    If r.GetBoolean(2) Then bits.Add(r.GetString(1)) Else wide.Add(r.GetString(0) & "." & r.GetString(1))
                End While
            End Using
        End If
        Return wide
    End Function

    Private Sub WriteColMetadata(cols As List(Of Col))
        W(&H81) : W16(cols.Count)
        For Each c In cols
            W32(0) : W16(If(c.Nullable, 1, 0) Or 8 Or If(c.Identity, &H10, 0))
            W(c.Tds)
            Select Case c.Tds
                Case &H6A : W(CByte(c.Size), c.Prec, c.Scale)
                Case &HE7 : W16(If(c.Size < 0, &HFFFF, c.Size * 2)) : W(Collation)
                Case &HA5 : W16(If(c.Size < 0, &HFFFF, c.Size))
                Case Else : If Not FixedTypes.Contains(c.Tds) Then W(CByte(c.Size))
            End Select
            WBVar(c.Name)
        Next
    End Sub

    Private Sub WriteRow(cols As List(Of Col), values As Object())
        W(&HD1)
        For i = 0 To cols.Count - 1
            Dim c = cols(i), v = values(i)
            If c.Tds = &HE7 OrElse c.Tds = &HA5 Then
                Dim bytes As Byte() = Nothing
                If Not IsDBNull(v) Then bytes = If(c.Tds = &HA5, DirectCast(v, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
                If c.Size < 0 Then
                    If bytes Is Nothing Then W64(-1) Else W64(bytes.Length) : If bytes.Length > 0 Then W32(bytes.Length) : W(bytes)
                    If bytes IsNot Nothing Then W32(0)
                ElseIf bytes Is Nothing Then
                    W16(&HFFFF)
                Else
                    W16(bytes.Length) : W(bytes)
                End If
            ElseIf IsDBNull(v) Then
                W(0)
            Else
                Dim withLength = Not FixedTypes.Contains(c.Tds)
                Select Case c.Tds
                    Case &H68, &H32
                        If withLength Then W(1)
                        W(If(Convert.ToBoolean(v), CByte(1), CByte(0)))
                    Case &H26, &H30, &H34, &H38, &H7F
                        If withLength Then W(CByte(c.Size))
                        Select Case c.Size
                            Case 1 : W(Convert.ToByte(v))
                            Case 2 : W16(Convert.ToInt16(v))
                            Case 4 : W32(Convert.ToInt32(v))
                            Case Else : W64(Convert.ToInt64(v))
                        End Select
                    Case &H6D, &H3B, &H3E
                        If withLength Then W(CByte(c.Size))
                        W(If(c.Size = 4, BitConverter.GetBytes(Convert.ToSingle(v)), BitConverter.GetBytes(Convert.ToDouble(v))))
                    Case &H6A : W(17) : W(EncodeDecimal(Convert.ToDecimal(v), c.Scale))
                    Case &H6F, &H3D
                        Dim d = Convert.ToDateTime(v)
                        If withLength Then W(8)
                        W32(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)) : W32(CInt(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond)))
                    Case &H24 : W(16) : W(DirectCast(v, Guid).ToByteArray())
                End Select
            End If
        Next
    End Sub

    ''' <summary>TABNAME and COLINFO: each column's base table and name, and whether it is a key (for SqlCommandBuilder and KeyInfo).</summary>
    Private Sub WriteBrowseInfo(schema As DataTable)
        Dim tables = schema.Rows.Cast(Of DataRow)().Select(Function(x) x("BaseTableName").ToString()).Where(Function(x) x <> "").Distinct().ToList()
        If tables.Count = 0 Then Return
        W(&HA4) : W16(tables.Sum(Function(t) 3 + t.Length * 2))
        For Each t In tables : W(1) : WUSVar(t) : Next
        Dim info As New MemoryStream(), saved = outBuf
        outBuf = info
        For i = 0 To schema.Rows.Count - 1
            ' FreeTDS reports the base name as the column's name: a column under an alias counts as an expression,
            ' and the others give their name as the query spells it (MariaDB compares column names without case).
            Dim row = schema.Rows(i), baseName = row("ColumnName").ToString()
            Dim tableNum = If(String.Equals(row("BaseColumnName").ToString(), baseName, StringComparison.OrdinalIgnoreCase), tables.IndexOf(row("BaseTableName").ToString()) + 1, 0)
            Dim status = If(tableNum = 0, 4, &H20) Or If(row("IsKey") IsNot DBNull.Value AndAlso CBool(row("IsKey")), 8, 0)
            W(CByte(i + 1), CByte(tableNum), CByte(status))
            If (status And &H20) <> 0 Then WBVar(baseName)
        Next
        outBuf = saved
        W(&HA5) : W16(CInt(info.Length)) : W(info.ToArray())
    End Sub

    Private Shared Function EncodeDecimal(v As Decimal, scale As Byte) As Byte()
        Dim n = Numerics.BigInteger.Parse(Decimal.Round(Math.Abs(v), scale).ToString("F" & scale, Globalization.CultureInfo.InvariantCulture).Replace(".", ""))
        Dim mag = n.ToByteArray()
        Dim res(16) As Byte
        res(0) = If(v < 0, CByte(0), CByte(1))
        Array.Copy(mag, 0, res, 1, Math.Min(16, mag.Length))
        Return res
    End Function
#End Region

#Region "Statements"
    ''' <summary>Runs rewritten SQL; writes each result set, then the closing DONE (or DONEPROC).</summary>
    Private Function Execute(sql As String, params As List(Of MySqlParameter), inProc As Boolean, Optional metaOnly As Boolean = False) As Boolean
        Dim doneTok As Byte = If(inProc, CByte(&HFF), CByte(&HFD))
        bitColumns.Clear()
        WideColumns()
        Dim mysql = TSql.Rewrite(sql, bitColumns, Function(c) bits.Contains(c.ToLowerInvariant()))
        If Trace Then Console.Error.WriteLine("T-SQL: " & sql & vbLf & "  -> " & mysql)
        If TSql.IsBegin(mysql) Then
            Exec("START TRANSACTION") : BeginTran()
            WriteDone(doneTok, 0, 0, 0) : Return True
        ElseIf TSql.IsEnd(mysql) <> "" Then
            Dim kind = TSql.IsEnd(mysql)
            Exec(kind) : EndTran(If(kind = "COMMIT", CByte(9), CByte(10)))
            WriteDone(doneTok, 0, 0, 0) : Return True
        End If
        ' Session options that SqlClient sends around a KeyInfo or schema-only read.
        Dim fmtOnly = metaOnly OrElse Regex.IsMatch(mysql, "SET\s+FMTONLY\s+ON", RegexOptions.IgnoreCase)
        mysql = Regex.Replace(mysql, "\s*SET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\s*;?", " ", RegexOptions.IgnoreCase)
        If mysql.Trim() = "" Then WriteDone(doneTok, 0, 0, 0) : Return True
        If Regex.IsMatch(mysql, "\b(CREATE|ALTER|DROP|RENAME)\s+(TABLE|DATABASE)\b|^\s*USE\b", RegexOptions.IgnoreCase) Then wide = Nothing
        Try
            Using cmd As New MySqlCommand(mysql, db)
                If params IsNot Nothing Then cmd.Parameters.AddRange(params.ToArray())
                Using r = cmd.ExecuteReader()
                    Do
                        If r.FieldCount > 0 Then
                            Dim rows As New List(Of Object())
                            While r.Read()
                                Dim vals(r.FieldCount - 1) As Object
                                r.GetValues(vals)
                                rows.Add(vals)
                            End While
                            Dim cols = Describe(r, rows)
                            WriteColMetadata(cols)
                            WriteBrowseInfo(r.GetSchemaTable())
                            If fmtOnly Then rows.Clear()
                            For Each row In rows : WriteRow(cols, row) : Next
                            WriteDone(doneTok, &H11, &HC1, rows.Count)
                        End If
                    Loop While r.NextResult()
                    Dim verb = Regex.Match(mysql, "^\s*(INSERT|DELETE|UPDATE)", RegexOptions.IgnoreCase).Value.Trim().ToUpperInvariant()
                    WriteDone(doneTok, If(r.RecordsAffected >= 0, &H10, 0), If(verb = "INSERT", &HC3, If(verb = "DELETE", &HC4, If(verb = "UPDATE", &HC5, 0))), Math.Max(0, r.RecordsAffected))
                End Using
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is MySqlException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is FormatException
            WriteDbError(ex)
            WriteDone(doneTok, 2, 0, 0)
            Return False
        End Try
    End Function

    Private Sub Exec(sql As String)
        Using cmd As New MySqlCommand(sql, db)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub BeginTran()
        tranId += 1 : inTran = True
        W(&HE3) : W16(1 + 1 + 8 + 1) : W(8, 8) : W64(tranId) : W(0)
    End Sub
    Private Sub EndTran(type As Byte)
        inTran = False
        W(&HE3) : W16(1 + 1 + 1 + 8) : W(type, 0, 8) : W64(tranId)
    End Sub

    Private Sub Batch(text As String)
        Dim m = Regex.Match(text, "^\s*insert\s+bulk\s+(\S+)\s*\((.*)\)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then
            ' SqlBulkCopy announces the table and columns; the rows follow in a bulk-load message.
            bulkTable = TSql.Rewrite(m.Groups(1).Value)
            WriteDone(&HFD, 0, 0, 0)
        ElseIf Regex.IsMatch(text, "^\s*select\s+@@trancount;\s*SET\s+FMTONLY\s+ON", RegexOptions.IgnoreCase) Then
            BulkMetadata(text)
        Else
            Execute(text, Nothing, False)
        End If
        Flush()
    End Sub

    ''' <summary>SqlBulkCopy asks for @@trancount, the table's columns and their collations.</summary>
    Private Sub BulkMetadata(text As String)
        Dim table = Regex.Match(text, "select \* from (.+?) SET FMTONLY OFF", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
        Dim ok = Execute("SELECT " & If(inTran, 1, 0), Nothing, False) AndAlso Execute("SELECT * FROM " & table & " WHERE 1=0", Nothing, False)
        If Not ok Then Return
        Dim names As New List(Of String)
        Using cmd As New MySqlCommand("SELECT * FROM " & TSql.Rewrite(table) & " WHERE 1=0", db), r = cmd.ExecuteReader()
            For i = 0 To r.FieldCount - 1 : names.Add(r.GetName(i)) : Next
        End Using
        Dim cols As New List(Of Col) From {
            New Col With {.Name = "colid", .Tds = &H26, .Size = 4}, New Col With {.Name = "name", .Tds = &HE7, .Size = 128},
            New Col With {.Name = "tds_collation_100", .Tds = &HA5, .Size = 5}, New Col With {.Name = "collation_name", .Tds = &HE7, .Size = 128}}
        WriteColMetadata(cols)
        For i = 0 To names.Count - 1
            WriteRow(cols, New Object() {i + 1, names(i), Collation, "SQL_Latin1_General_CP1_CI_AS"})
        Next
        WriteDone(&HFD, &H10, &HC1, names.Count)
    End Sub

    Private Sub TransactionRequest(msg As Byte())
        Dim pos = HeadersLength(msg)
        Dim req = BitConverter.ToUInt16(msg, pos)
        Select Case req
            Case 5 : Exec("START TRANSACTION") : BeginTran()
            Case 7 : Exec("COMMIT") : EndTran(9)
            Case 8 : Exec("ROLLBACK") : EndTran(10)
        End Select
        WriteDone(&HFD, 0, 0, 0)
        Flush()
    End Sub
#End Region

#Region "RPC and bulk load values"
    Private Sub Rpc(msg As Byte())
        Dim pos = HeadersLength(msg)
        Do While pos < msg.Length
            Dim nameLen = BitConverter.ToUInt16(msg, pos) : pos += 2
            Dim procName As String
            If nameLen = &HFFFF Then
                Dim id = BitConverter.ToUInt16(msg, pos) : pos += 2
                procName = If(id = 10, "sp_executesql", If(id = 13, "sp_prepexec", "proc#" & id))
            Else
                procName = Encoding.Unicode.GetString(msg, pos, nameLen * 2) : pos += nameLen * 2
            End If
            pos += 2 ' option flags
            Dim names As New List(Of String), values As New List(Of Object)
            While pos < msg.Length AndAlso msg(pos) <> &H80 AndAlso msg(pos) <> &HFF
                Dim pnLen = msg(pos) : pos += 1
                names.Add(Encoding.Unicode.GetString(msg, pos, pnLen * 2)) : pos += pnLen * 2
                pos += 1 ' status flags
                Dim ti = ReadTypeInfo(msg, pos, False)
                values.Add(ReadValue(msg, pos, ti))
            End While
            If pos < msg.Length Then pos += 1
            ' sp_executesql(stmt, decl, values), sp_prepare(handle, decl, stmt), sp_execute(handle, values),
            ' sp_prepexec(handle, decl, stmt, values), sp_unprepare(handle)
            Dim ok = True, handle = 0, stmt As String = Nothing, decl = "", first = 0, metaOnly = False
            Select Case procName.ToLowerInvariant()
                Case "sp_executesql", "proc#10" : stmt = Str(values(0)) : decl = If(values.Count > 1, Str(values(1)), "") : first = 2
                Case "sp_prepare", "proc#11", "sp_prepexec"
                    handle = prepared.Count + 1
                    prepared(handle) = {Str(values(2)), Str(values(1))}
                    stmt = Str(values(2)) : decl = Str(values(1)) : first = 3
                    ' sp_prepare answers with the statement's columns only (no rows; nothing but a SELECT is run)
                    metaOnly = procName <> "sp_prepexec"
                    If metaOnly AndAlso Not Regex.IsMatch(stmt, "^\s*SELECT\b", RegexOptions.IgnoreCase) Then stmt = Nothing
                Case "sp_execute", "proc#12"
                    stmt = prepared(CInt(values(0)))(0) : decl = prepared(CInt(values(0)))(1) : first = 1
                Case "sp_pkeys", "sp_statistics", "sp_special_columns"
                    ' ODBC's SQLPrimaryKeys, SQLStatistics and SQLSpecialColumns (FreeTDS): key information from MariaDB's catalog
                    stmt = CatalogQueries(procName)
                Case "sp_unprepare", "proc#15"
                Case Else
                    WriteError(2812, "Could not find stored procedure '" & procName & "'.")
                    WriteDone(&HFF, 2, 0, 0)
                    ok = False
            End Select
            If stmt IsNot Nothing Then
                Dim declNames = Regex.Matches(decl, "(?:^|,)\s*(@\w+)").Cast(Of Match)().Select(Function(x) x.Groups(1).Value).ToList()
                Dim ps As New List(Of MySqlParameter)
                For i = first To Math.Max(values.Count, first + If(metaOnly, declNames.Count, 0)) - 1
                    Dim n = If(i < names.Count AndAlso names(i) <> "", names(i), If(i - first < declNames.Count, declNames(i - first), "@P" & (i - first + 1)))
                    ' Parameters named @@name (019's SQL): MariaDB reads @@name as a system variable.
                    If n.StartsWith("@@") Then stmt = Regex.Replace(stmt, Regex.Escape(n) & "\b", "@" & n.Substring(2), RegexOptions.IgnoreCase) : n = "@" & n.Substring(2)
                    ps.Add(New MySqlParameter(n, If(i < values.Count, values(i), DBNull.Value)))
                Next
                ok = Execute(stmt, ps, True, metaOnly)
            End If
            If handle > 0 Then
                ' the prepared handle goes back in the first (output) parameter
                W(&HAC) : W16(0) : WBVar(names(0)) : W(1) : W32(0) : W16(9) : W(&H26, 4) : W(4) : W32(handle)
            End If
            W(&H79) : W32(If(ok, 0, -6))
            WriteDone(&HFE, If(pos < msg.Length, 1, 0), &HE0, 0)
        Loop
        Flush()
    End Sub

    Private Shared ReadOnly CatalogQueries As New Dictionary(Of String, String) From {
        {"sp_pkeys", "SELECT TABLE_SCHEMA AS TABLE_QUALIFIER, 'dbo' AS TABLE_OWNER, TABLE_NAME, COLUMN_NAME, SEQ_IN_INDEX AS KEY_SEQ, INDEX_NAME AS PK_NAME " &
            "FROM information_schema.STATISTICS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @table_name AND INDEX_NAME = 'PRIMARY' ORDER BY SEQ_IN_INDEX"},
        {"sp_statistics", "SELECT TABLE_SCHEMA AS TABLE_QUALIFIER, 'dbo' AS TABLE_OWNER, TABLE_NAME, NON_UNIQUE, TABLE_NAME AS INDEX_QUALIFIER, INDEX_NAME, 3 AS TYPE, SEQ_IN_INDEX, " &
            "COLUMN_NAME, COLLATION, CARDINALITY, NULL AS PAGES, NULL AS FILTER_CONDITION FROM information_schema.STATISTICS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @table_name " &
            "AND (@is_unique IS NULL OR @is_unique <> 'Y' OR NON_UNIQUE = 0) ORDER BY NON_UNIQUE, INDEX_NAME, SEQ_IN_INDEX"},
        {"sp_special_columns", "SELECT 2 AS SCOPE, c.COLUMN_NAME, IF(c.DATA_TYPE LIKE '%int', 4, 12) AS DATA_TYPE, c.DATA_TYPE AS TYPE_NAME, c.NUMERIC_PRECISION AS `PRECISION`, " &
            "c.CHARACTER_MAXIMUM_LENGTH AS LENGTH, c.NUMERIC_SCALE AS SCALE, 1 AS PSEUDO_COLUMN FROM information_schema.COLUMNS c WHERE c.TABLE_SCHEMA = DATABASE() AND c.TABLE_NAME = @table_name AND c.COLUMN_KEY = 'PRI'"}}

    Private Shared Function Str(v As Object) As String
        Return If(IsDBNull(v), "", CStr(v))
    End Function

    Private Class TypeInfo
        Public Tds As Byte, MaxLen As Integer, Scale As Byte
    End Class

    Private Shared Function ReadTypeInfo(m As Byte(), ByRef pos As Integer, inMetadata As Boolean) As TypeInfo
        Dim ti As New TypeInfo With {.Tds = m(pos)} : pos += 1
        Select Case ti.Tds
            Case &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D, &H3A, &H3C, &H7A, &H1F, &H28
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24 : ti.MaxLen = m(pos) : pos += 1
            Case &H6A, &H6C : ti.MaxLen = m(pos) : ti.Scale = m(pos + 2) : pos += 3
            Case &H29, &H2A, &H2B : ti.Scale = m(pos) : pos += 1
            Case &HA7, &HAF, &HE7, &HEF
                ti.MaxLen = BitConverter.ToUInt16(m, pos) : pos += 2 + 5
            Case &HA5, &HAD : ti.MaxLen = BitConverter.ToUInt16(m, pos) : pos += 2
            Case &H23, &H63, &H22
                ti.MaxLen = BitConverter.ToInt32(m, pos) : pos += 4
                If ti.Tds <> &H22 Then pos += 5
                If inMetadata Then
                    Dim parts = m(pos) : pos += 1
                    For i = 1 To parts : pos += 2 + BitConverter.ToUInt16(m, pos) * 2 : Next
                End If
            Case Else : Throw New NotSupportedException("TDS type 0x" & ti.Tds.ToString("X2"))
        End Select
        Return ti
    End Function

    Private Shared Function ReadValue(m As Byte(), ByRef pos As Integer, ti As TypeInfo) As Object
        Dim len As Integer
        Select Case ti.Tds
            Case &H30 : len = 1
            Case &H32 : pos += 1 : Return m(pos - 1) <> 0
            Case &H34 : len = 2
            Case &H38, &H3B, &H3A, &H7A : len = 4
            Case &H7F, &H3E, &H3D, &H3C : len = 8
            Case &H1F : Return DBNull.Value
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD
                Dim bytes As Byte()
                If ti.MaxLen = &HFFFF Then
                    Dim total = BitConverter.ToInt64(m, pos) : pos += 8
                    If total = -1 Then Return DBNull.Value
                    Dim ms As New MemoryStream()
                    Do
                        Dim chunk = BitConverter.ToInt32(m, pos) : pos += 4
                        If chunk = 0 Then Exit Do
                        ms.Write(m, pos, chunk) : pos += chunk
                    Loop
                    bytes = ms.ToArray()
                Else
                    len = BitConverter.ToUInt16(m, pos) : pos += 2
                    If len = &HFFFF Then Return DBNull.Value
                    bytes = New Byte(len - 1) {} : Array.Copy(m, pos, bytes, 0, len) : pos += len
                End If
                Return Decode(ti.Tds, bytes)
            Case &H23, &H63, &H22
                len = BitConverter.ToInt32(m, pos) : pos += 4
                If len = -1 Then Return DBNull.Value
                Dim b(len - 1) As Byte : Array.Copy(m, pos, b, 0, len) : pos += len
                Return Decode(ti.Tds, b)
            Case Else
                len = m(pos) : pos += 1
                If len = 0 Then Return DBNull.Value
        End Select
        Dim v = New Byte(len - 1) {} : Array.Copy(m, pos, v, 0, len) : pos += len
        Select Case ti.Tds
            Case &H30 : Return v(0)
            Case &H34 : Return BitConverter.ToInt16(v, 0)
            Case &H38 : Return BitConverter.ToInt32(v, 0)
            Case &H7F : Return BitConverter.ToInt64(v, 0)
            Case &H32, &H68 : Return v(0) <> 0
            Case &H3B : Return BitConverter.ToSingle(v, 0)
            Case &H3E : Return BitConverter.ToDouble(v, 0)
            Case &H24 : Return New Guid(v)
            Case &H3C, &H7A, &H6E
                Dim money = If(len = 4, CLng(BitConverter.ToInt32(v, 0)), (CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4))
                Return money / 10000D
            Case &H26
                Select Case len
                    Case 1 : Return v(0)
                    Case 2 : Return BitConverter.ToInt16(v, 0)
                    Case 4 : Return BitConverter.ToInt32(v, 0)
                    Case Else : Return BitConverter.ToInt64(v, 0)
                End Select
            Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(v, 0)), BitConverter.ToDouble(v, 0))
            Case &H3D, &H3A, &H6F
                If len = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                ' A datetime counts in 1/300 s: it stands as the whole milliseconds SQL Server shows for it,
                ' which MariaDB keeps whole, so the value read back and sent in a WHERE equals the one stored.
                Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddTicks(CLng(Math.Round(BitConverter.ToUInt32(v, 4) / 0.3)) * TimeSpan.TicksPerMillisecond)
            Case &H6A, &H6C
                Dim mag(len - 1) As Byte
                Array.Copy(v, 1, mag, 0, len - 1)
                Dim n = New Numerics.BigInteger(mag)
                Dim d = CDec(n) / CDec(Math.Pow(10, ti.Scale))
                Return If(v(0) = 0, -d, d)
            Case &H28, &H29, &H2A, &H2B
                Dim timeLen = If(ti.Tds = &H28, 0, If(ti.Scale <= 2, 3, If(ti.Scale <= 4, 4, 5)))
                Dim ticks As Long = 0
                For i = timeLen - 1 To 0 Step -1 : ticks = (ticks << 8) Or v(i) : Next
                ticks *= CLng(Math.Pow(10, 7 - ti.Scale))
                If ti.Tds = &H29 Then Return New TimeSpan(ticks)
                Dim days = v(timeLen) Or (CInt(v(timeLen + 1)) << 8) Or (CInt(v(timeLen + 2)) << 16)
                Dim dt = New DateTime(1, 1, 1).AddDays(days).AddTicks(ticks)
                If ti.Tds = &H2B Then dt = dt.AddMinutes(BitConverter.ToInt16(v, timeLen + 3))
                Return dt
        End Select
        Throw New NotSupportedException("TDS type 0x" & ti.Tds.ToString("X2"))
    End Function

    Private Shared Function Decode(tds As Byte, b As Byte()) As Object
        Select Case tds
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(b)
            Case &HA7, &HAF, &H23 : Return Latin1.GetString(b)
            Case Else : Return b
        End Select
    End Function

    ''' <summary>The rows SqlBulkCopy sends after "insert bulk": inserted into the table in one transaction.</summary>
    Private Sub BulkLoad(msg As Byte())
        Dim pos = 0
        Dim tis As New List(Of TypeInfo), names As New List(Of String)
        Dim count = 0
        Dim ok = True
        If Not inTran Then Exec("START TRANSACTION")
        Try
            Do While pos < msg.Length
                Dim tok = msg(pos) : pos += 1
                Select Case tok
                    Case &H81
                        Dim n = BitConverter.ToUInt16(msg, pos) : pos += 2
                        For i = 1 To n
                            pos += 6
                            tis.Add(ReadTypeInfo(msg, pos, True))
                            Dim l = msg(pos) : pos += 1
                            names.Add(Encoding.Unicode.GetString(msg, pos, l * 2)) : pos += l * 2
                        Next
                    Case &HD1
                        Dim ps As New List(Of MySqlParameter)
                        For i = 0 To tis.Count - 1
                            If tis(i).Tds = &H23 OrElse tis(i).Tds = &H63 OrElse tis(i).Tds = &H22 Then
                                If msg(pos) = 0 Then pos += 1 : ps.Add(New MySqlParameter("@b" & i, DBNull.Value)) : Continue For
                                pos += 1 + msg(pos) + 8
                            End If
                            ps.Add(New MySqlParameter("@b" & i, ReadValue(msg, pos, tis(i))))
                        Next
                        Dim sql = "INSERT INTO " & bulkTable & " (" & String.Join(",", names.Select(Function(x) "`" & x & "`")) & ") VALUES (" & String.Join(",", ps.Select(Function(p) p.ParameterName)) & ")"
                        Using cmd As New MySqlCommand(sql, db)
                            cmd.Parameters.AddRange(ps.ToArray())
                            cmd.ExecuteNonQuery()
                        End Using
                        count += 1
                    Case Else : Exit Do
                End Select
            Loop
            If Not inTran Then Exec("COMMIT")
        Catch ex As Exception When TypeOf ex Is MySqlException OrElse TypeOf ex Is NotSupportedException
            If Not inTran Then Exec("ROLLBACK")
            WriteDbError(ex) : ok = False
        End Try
        WriteDone(&HFD, If(ok, &H10, 2), 0, If(ok, count, 0))
        Flush()
    End Sub
#End Region
End Class
