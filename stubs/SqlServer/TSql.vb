' Stands in for Microsoft SQL Server: turns the T-SQL that the program's own code and EF6 send
' into MariaDB's dialect (TOP, GETDATE, DATEADD/DATEDIFF, ISNULL, CHARINDEX, LEN, CONVERT/CAST,
' IIF, [names], dbo., IDENTITY, @@IDENTITY/SCOPE_IDENTITY, nvarchar(max), datetime2, sp_rename,
' ALTER COLUMN, OFFSET/FETCH, INFORMATION_SCHEMA, IF [NOT] EXISTS on sys.objects).
Public Module TSql
    Private Const RO As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Public Function IsBegin(sql As String) As Boolean
        Return Regex.IsMatch(sql, "^\s*BEGIN\s+TRAN(SACTION)?\s*(\w+)?\s*;?\s*$", RO)
    End Function

    Public Function IsEnd(sql As String) As String
        Dim m = Regex.Match(sql, "^\s*(COMMIT|ROLLBACK)(\s+TRAN(SACTION)?)?\s*(\w+)?\s*;?\s*$", RO)
        Return If(m.Success, m.Groups(1).Value.ToUpperInvariant(), "")
    End Function

    ''' <param name="bitColumns">gets the names of result columns made by CAST(... AS bit), which MariaDB returns as numbers</param>
    ''' <param name="isBit">tells whether a column name is a bit column: 'True' and 'False' given to it become 1 and 0</param>
    Public Function Rewrite(sql As String, Optional bitColumns As HashSet(Of String) = Nothing, Optional isBit As Func(Of String, Boolean) = Nothing) As String
        ' A batch of statements on lines of their own without ';' (022's access rights): each is rewritten alone.
        Dim stmts = Regex.Split(sql, "\r?\n(?=[ \t]*(?:INSERT|UPDATE|DELETE)\b)", RegexOptions.IgnoreCase)
        If stmts.Length > 1 AndAlso Not Regex.IsMatch(sql, "^\s*IF\b", RO) Then Return String.Join(";" & vbLf, stmts.Where(Function(x) x.Trim() <> "").Select(Function(x) Rewrite(x.TrimEnd().TrimEnd(";"c), bitColumns, isBit)))
        ' sp_rename of a column (the program's patch and EF migrations) becomes RENAME COLUMN.
        sql = Regex.Replace(sql, "EXEC(UTE)?\s+sp_rename\s+(@objname\s*=\s*)?N?'(\[?dbo\]?\.)?\[?(\w+)\]?\.\[?(\w+)\]?'\s*,\s*(@newname\s*=\s*)?N?'(\w+)'\s*,\s*(@objtype\s*=\s*)?N?'COLUMN'",
                            "ALTER TABLE `$4` RENAME COLUMN `$5` TO `$7`", RO)
        ' EF6's database checks: existence by db_id/sys.databases, and the snapshot setting (MariaDB's InnoDB reads snapshots already).
        sql = Regex.Replace(sql, "^\s*IF\s+db_id\s*\(\s*N?('[^']*')\s*\)\s+IS\s+NOT\s+NULL\s+SELECT\s+1\s+ELSE\s+SELECT\s+Count\(\*\)\s+FROM\s+sys\.databases\b.*$",
                            "SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = $1", RO)
        sql = Regex.Replace(sql, "^.*\balter\s+database\s+\S+\s+set\s+read_committed_snapshot\b.*$", "", RO)
        sql = Regex.Replace(sql, "serverproperty\s*\(\s*N?'EngineEdition'\s*\)", "3", RO)
        ' The catalog procedures behind SqlConnection.GetSchema("Columns") and ("Indexes").
        sql = Regex.Replace(sql, "^\s*EXEC\s+sys\.sp_columns_managed\s+(@\w+),\s*(@\w+),\s*(@\w+),\s*(@\w+).*$",
            "SELECT TABLE_SCHEMA AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, COLUMN_DEFAULT, IS_NULLABLE, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, " &
            "CHARACTER_OCTET_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, DATETIME_PRECISION, CHARACTER_SET_NAME, COLLATION_NAME FROM information_schema.COLUMNS " &
            "WHERE TABLE_SCHEMA = DATABASE() AND ($3 IS NULL OR TABLE_NAME = $3) AND ($4 IS NULL OR COLUMN_NAME = $4) ORDER BY TABLE_NAME, ORDINAL_POSITION", RO)
        sql = Regex.Replace(sql, "^\s*EXEC\s+sys\.sp_indexes_managed\s+(@\w+),\s*(@\w+),\s*(@\w+),\s*(@\w+).*$",
            "SELECT DISTINCT TABLE_SCHEMA AS constraint_catalog, 'dbo' AS constraint_schema, INDEX_NAME AS constraint_name, TABLE_SCHEMA AS table_catalog, 'dbo' AS table_schema, " &
            "TABLE_NAME AS table_name, INDEX_NAME AS index_name, IF(INDEX_NAME = 'PRIMARY', 'CLUSTERED', 'NONCLUSTERED') AS type_desc FROM information_schema.STATISTICS " &
            "WHERE TABLE_SCHEMA = DATABASE() AND ($3 IS NULL OR TABLE_NAME = $3) AND ($4 IS NULL OR INDEX_NAME = $4)", RO)
        ' 020 PatchDB drops a column's default constraint through sys.default_constraints.
        sql = Regex.Replace(sql, "^\s*DECLARE\s+@tableName\s+VARCHAR\(MAX\)\s*=\s*'([^']*)';\s*DECLARE\s+@columnName\s+VARCHAR\(MAX\)\s*=\s*'([^']*)';.*SYS\.DEFAULT_CONSTRAINTS.*$",
                            "ALTER TABLE `$1` ALTER COLUMN `$2` DROP DEFAULT", RO)
        ' Mask string and binary (0x...) literals so that nothing below touches their text. Dates written the way the
        ' program writes them for SQL Server (yyyyMMdd HH:mm:ss) get the form MariaDB reads.
        Dim lits As New List(Of String)
        Dim s = Regex.Replace(sql, "(?:(?<![\w@])N)?('(?:[^']|'')*'|\b0x[0-9A-Fa-f]+)", Function(m)
                                                                      lits.Add(Regex.Replace(m.Groups(1).Value, "^'(\d{4})(\d\d)(\d\d)( \d\d:\d\d(:\d\d(\.\d+)?)?)'$", "'$1-$2-$3$4'"))
                                                                      Return ChrW(1) & (lits.Count - 1) & ChrW(2)
                                                                  End Function)
        ' IF [NOT] EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'x') ...) statement
        s = Regex.Replace(s, "^\s*IF\s+(NOT\s+)?EXISTS\s*\(\s*SELECT\s+\*\s+FROM\s+sys\.objects\s+WHERE\s+object_id\s*=\s*OBJECT_ID\(\x01(\d+)\x02\)((?:[^()]|\([^()]*\))*)\)\s*(BEGIN\s+)?(.*?)(\s+END)?\s*$",
                          Function(m) IfObject(m, lits), RO)
        ' Types and options of CREATE/ALTER TABLE.
        If Regex.IsMatch(s, "\b(CREATE|ALTER)\s+TABLE\b", RO) Then
            Const typePos = "(?<=[\w\]`]\s+)(?<!\b(?:ADD|COLUMN|TABLE|CONSTRAINT)\s+)"    ' a type follows the column's name
            s = Regex.Replace(s, "\bWITH\s*\(\s*PAD_INDEX[^)]*\)", "", RO)
            s = Regex.Replace(s, "\bON\s+\[PRIMARY\]", "", RO)
            s = Regex.Replace(s, typePos & "\[(int|bigint|smallint|tinyint|bit|n?varchar|n?char|decimal|numeric|float|real|datetime2?|smalldatetime|date|time|image|n?text|varbinary|binary|uniqueidentifier|money)\]", "$1", RO)
            s = Regex.Replace(s, typePos & "\b(n?varchar|varbinary)\s*\(\s*max\s*\)", Function(m) If(m.Groups(1).Value.ToLower() = "varbinary", "LONGBLOB", "LONGTEXT"), RO)
            For Each p In {"image=LONGBLOB", "ntext=LONGTEXT", "text=LONGTEXT", "datetime2=DATETIME(6)", "datetime=DATETIME(3)", "smalldatetime=DATETIME",
                           "bit=TINYINT(1)", "tinyint=TINYINT UNSIGNED", "uniqueidentifier=CHAR(36)", "money=DECIMAL(19,4)", "float=DOUBLE", "real=FLOAT"}
                Dim kv = p.Split("="c)
                s = Regex.Replace(s, typePos & "\b" & kv(0) & "\b(?!\s*\()", kv(1), RO)
            Next
            s = Regex.Replace(s, "\bIDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?", "AUTO_INCREMENT", RO)
            s = Regex.Replace(s, "\b(NON)?CLUSTERED\b", "", RO)
            s = Regex.Replace(s, "\bWITH\s+(NO)?CHECK\s+ADD\b", "ADD", RO)
            s = Regex.Replace(s, "\bALTER\s+COLUMN\b(?!\s+\S+\s+DROP\s+DEFAULT)", "MODIFY COLUMN", RO)
            ' MariaDB names no primary key or default: PK_... is the primary key, DF_table_column the column's default.
            s = Regex.Replace(s, "\bCONSTRAINT\s+\[?DF_\w+\]?\s+DEFAULT\b", "DEFAULT", RO)
            s = Regex.Replace(s, "\bDROP\s+CONSTRAINT\s+\[?PK_[^\]\s;]*\]?", "DROP PRIMARY KEY", RO)
            s = Regex.Replace(s, "\bALTER\s+TABLE\s+(\[?(\w+)\]?)\s+DROP\s+CONSTRAINT\s+\[?DF_\2_(\w+)\]?", "ALTER TABLE $1 ALTER COLUMN $3 DROP DEFAULT", RO)
        End If
        s = Regex.Replace(s, "^\s*SET\s+IDENTITY_INSERT\s+\S+\s+(ON|OFF)\s*;?\s*$", "", RO)
        ' Names: [dbo].[x], dbo.x, [x]
        s = Regex.Replace(s, "(\[dbo\]|(?<![\w.])dbo)\.", "", RO)
        s = Regex.Replace(s, "\[((?:[^\]]|\]\])+)\]", Function(m) "`" & m.Groups(1).Value.Replace("]]", "]").Replace("`", "``") & "`")
        ' Catalog views, in the shape SQL Server gives them.
        s = Regex.Replace(s, "\bINFORMATION_SCHEMA\.(TABLES|COLUMNS)\b(\s+AS\s+\w+|\s+(?!(?i:WHERE|ORDER|GROUP|JOIN|INNER|LEFT|ON)\b)\w+)?",
                          Function(m) "(SELECT TABLE_SCHEMA AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, TABLE_NAME, " &
                              If(m.Groups(1).Value = "TABLES", "TABLE_TYPE", "COLUMN_NAME, ORDINAL_POSITION, COLUMN_DEFAULT, IS_NULLABLE, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE") &
                              " FROM information_schema." & m.Groups(1).Value & " WHERE TABLE_SCHEMA = DATABASE())" & If(m.Groups(2).Success, m.Groups(2).Value, " AS " & m.Groups(1).Value), RegexOptions.None)
        s = Regex.Replace(s, "(\w+\.)?TABLE_SCHEMA\s*\+\s*(\x01\d+\x02)\s*\+\s*(\w+\.)?TABLE_NAME", "CONCAT($1TABLE_SCHEMA, $2, $3TABLE_NAME)", RO)
        ' SQL Server turns 'True' and 'False' into bit values; MariaDB would store 0 for both.
        If isBit IsNot Nothing Then
            Dim bool = Function(lit As String, col As String) As String
                           Dim v = lits(Integer.Parse(lit.Trim().Trim(ChrW(1), ChrW(2)))).ToLowerInvariant()
                           Return If((v = "'true'" OrElse v = "'false'") AndAlso isBit(col.Trim().Trim("`"c)), If(v = "'true'", "1", "0"), lit)
                       End Function
            s = Regex.Replace(s, "(`[^`]+`|\w+)(\s*(=|<>|!=)\s*)(\x01\d+\x02)", Function(m) m.Groups(1).Value & m.Groups(2).Value & bool(m.Groups(4).Value, m.Groups(1).Value))
            Dim ins = Regex.Match(s, "^\s*INSERT\s+(INTO\s+)?\S+\s*\(([^()]*)\)\s*VALUES\s*\(", RO)
            If ins.Success Then
                Dim cols = ins.Groups(2).Value.Split(","c)
                s = Calls(s, "VALUES", Function(a) "VALUES(" & String.Join(",", a.Select(Function(v, i) If(i < cols.Length AndAlso Regex.IsMatch(v, "^\s*\x01\d+\x02\s*$"), bool(v, cols(i)), v))) & ")")
            End If
        End If
        ' Functions and variables.
        s = Regex.Replace(s, "\bGETDATE\s*\(\s*\)(\s*([+-])\s*(\d+)\b)?", Function(m) If(m.Groups(1).Success, "(NOW(3) " & m.Groups(2).Value & " INTERVAL " & m.Groups(3).Value & " DAY)", "NOW(3)"), RO)
        s = Regex.Replace(s, "\bGETUTCDATE\s*\(\s*\)", "UTC_TIMESTAMP(3)", RO)
        s = Regex.Replace(s, "\bSYSDATETIME\s*\(\s*\)", "NOW(6)", RO)
        s = Regex.Replace(s, "@@IDENTITY\b|\bSCOPE_IDENTITY\s*\(\s*\)", "LAST_INSERT_ID()", RO)
        s = Regex.Replace(s, "@@ROWCOUNT\b", "ROW_COUNT()", RO)
        s = Regex.Replace(s, "\bISNULL\s*\(", "IFNULL(", RO)
        s = Regex.Replace(s, "\bCHARINDEX\s*\(", "LOCATE(", RO)
        s = Regex.Replace(s, "\bIIF\s*\(", "IF(", RO)
        s = Regex.Replace(s, "\bCOUNT_BIG\s*\(", "COUNT(", RO)
        s = Calls(s, "LEN", Function(a) "CHAR_LENGTH(RTRIM(" & a(0) & "))")
        s = Calls(s, "DATEADD", Function(a) "TIMESTAMPADD(" & Unit(a(0)) & "," & a(1) & "," & a(2) & ")")
        s = Calls(s, "DATEDIFF", Function(a) DateDiff(Unit(a(0)), a(1), a(2)))
        s = Calls(s, "DATEPART", Function(a) "EXTRACT(" & Unit(a(0)) & " FROM " & a(1) & ")")
        s = Calls(s, "CONVERT", Function(a) If(a.Count > 2 AndAlso (a(2).Trim() = "0" OrElse a(2).Trim() = "100"),
                                               "CONCAT(DATE_FORMAT(" & a(1) & ",'%b '),LPAD(DAY(" & a(1) & "),2,' '),DATE_FORMAT(" & a(1) & ",' %Y '),LPAD(DATE_FORMAT(" & a(1) & ",'%l'),2,' '),DATE_FORMAT(" & a(1) & ",':%i%p'))", "CAST(" & a(1) & " AS " & CastType(a(0)) & ")"))
        ' EF's typed NULLs (the UNION ALL of Include): a bare NULL takes the type of the other branches in MariaDB.
        s = Regex.Replace(s, "\bCAST\s*\(\s*NULL\s+AS\s+[\w`]+\s*(\([^()]*\))?\s*\)", "NULL", RO)
        If bitColumns IsNot Nothing Then
            For Each m As Match In Regex.Matches(s, "\bAS\s+bit\s*\).*?\bAS\s+`([^`]+)`", RO)
                bitColumns.Add(m.Groups(1).Value)
            Next
        End If
        s = Calls(s, "CAST", Function(a)
                                 Dim m = Regex.Match(a(0), "^(.*)\sAS\s+(.+)$", RO)
                                 Return If(m.Success, "CAST(" & m.Groups(1).Value & " AS " & CastType(m.Groups(2).Value) & ")", "CAST(" & a(0) & ")")
                             End Function)
        ' String concatenation with + (one operand at least a literal) becomes CONCAT.
        Const operand = "(?:\x01\d+\x02|[\w.`@]+(?:\([^()]*\))?)"
        s = Regex.Replace(s, operand & "(?:\s*\+\s*" & operand & ")+", Function(m) If(m.Value.Contains(ChrW(1)), "CONCAT(" & Regex.Replace(m.Value, "\s*\+\s*", ", ") & ")", m.Value))
        ' UPDATE alias SET ... FROM table AS alias JOIN ... (020 PatchDB) is MariaDB's UPDATE table AS alias JOIN ... SET ...
        s = Regex.Replace(s, "^\s*UPDATE\s+(\w+)\s+SET\s+([^()]*?)\s+FROM\s+(.*?\bAS\s+\1\b.*?)(\s+WHERE\s+.*)?$", "UPDATE $3 SET $2$4", RO)
        s = Regex.Replace(s, "^\s*ALTER\s+TABLE\s+\S+\s+(NO)?CHECK\s+CONSTRAINT\s+\S+\s*$", "", RO)
        s = Regex.Replace(s, "\bDEFAULT\s+VALUES\b", "() VALUES ()", RO)
        ' EF writes DELETE without FROM; EF's identity read-back follows the INSERT without a ';'.
        s = Regex.Replace(s, "^(\s*)DELETE\s+(?!FROM\b)", "$1DELETE FROM ", RO)
        s = Regex.Replace(s, "^(\s*(INSERT\b.*?\bVALUES\b|UPDATE\b).*?)\r?\n(\s*SELECT\b)", "$1;" & vbLf & "$3", RO)
        ' Paging: OFFSET/FETCH and TOP become LIMIT.
        s = Regex.Replace(s, "\bOFFSET\s+(\S+)\s+ROWS\s+FETCH\s+NEXT\s+(\S+)\s+ROWS\s+ONLY", "LIMIT $2 OFFSET $1", RO)
        s = Regex.Replace(s, "\bOFFSET\s+(\S+)\s+ROWS\b", "LIMIT 18446744073709551615 OFFSET $1", RO)
        s = Top(s)
        ' Put the literals back.
        Return Regex.Replace(s, "\x01(\d+)\x02", Function(m) lits(Integer.Parse(m.Groups(1).Value)))
    End Function

    Private Function IfObject(m As Match, lits As List(Of String)) As String
        Dim negate = m.Groups(1).Success
        Dim name = lits(Integer.Parse(m.Groups(2).Value)).Trim("'"c).Replace("[", "").Replace("]", "").Replace("dbo.", "")
        Dim body = m.Groups(5).Value
        ' MariaDB runs compound statements with IF as an anonymous block.
        Return "BEGIN NOT ATOMIC IF " & If(negate, "NOT ", "") & "EXISTS (SELECT 1 FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = '" & name & "' UNION SELECT 1 FROM information_schema.TABLE_CONSTRAINTS WHERE CONSTRAINT_SCHEMA = DATABASE() AND CONSTRAINT_NAME = '" & name & "') THEN " & body & "; END IF; END"
    End Function

    Private Function Unit(part As String) As String
        Select Case part.Trim().ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "YEAR"
            Case "quarter", "qq", "q" : Return "QUARTER"
            Case "month", "mm", "m" : Return "MONTH"
            Case "week", "wk", "ww" : Return "WEEK"
            Case "hour", "hh" : Return "HOUR"
            Case "minute", "mi", "n" : Return "MINUTE"
            Case "second", "ss", "s" : Return "SECOND"
            Case "millisecond", "ms" : Return "MICROSECOND"
            Case Else : Return "DAY"   ' day, dd, d, dayofyear, dy, y
        End Select
    End Function

    ''' <summary>DATEDIFF counts the boundaries crossed, so both ends are cut to the unit first.</summary>
    Private Function DateDiff(u As String, a As String, b As String) As String
        Select Case u
            Case "DAY" : Return "DATEDIFF(" & b & "," & a & ")"
            Case "YEAR" : Return "(YEAR(" & b & ")-YEAR(" & a & "))"
            Case "MONTH" : Return "PERIOD_DIFF(DATE_FORMAT(" & b & ",'%Y%m'),DATE_FORMAT(" & a & ",'%Y%m'))"
            Case "HOUR" : Return "TIMESTAMPDIFF(HOUR,DATE_FORMAT(" & a & ",'%Y-%m-%d %H:00:00'),DATE_FORMAT(" & b & ",'%Y-%m-%d %H:00:00'))"
            Case "MINUTE" : Return "TIMESTAMPDIFF(MINUTE,DATE_FORMAT(" & a & ",'%Y-%m-%d %H:%i:00'),DATE_FORMAT(" & b & ",'%Y-%m-%d %H:%i:00'))"
            Case "SECOND" : Return "TIMESTAMPDIFF(SECOND,DATE_FORMAT(" & a & ",'%Y-%m-%d %H:%i:%s'),DATE_FORMAT(" & b & ",'%Y-%m-%d %H:%i:%s'))"
            Case Else : Return "TIMESTAMPDIFF(" & u & "," & a & "," & b & ")"
        End Select
    End Function

    Private Function CastType(t As String) As String
        Dim m = Regex.Match(t.Trim(), "^`?(\w+)`?\s*(\(.*\))?$", RO)
        Dim size = If(m.Groups(2).Success AndAlso Not m.Groups(2).Value.ToLower().Contains("max"), m.Groups(2).Value, "")
        Select Case m.Groups(1).Value.ToLowerInvariant()
            Case "int", "bigint", "smallint", "tinyint", "bit" : Return "SIGNED"
            Case "varchar", "nvarchar", "char", "nchar", "text", "ntext" : Return "CHAR" & size
            Case "float" : Return "DOUBLE"
            Case "real" : Return "FLOAT"
            Case "datetime", "datetime2", "smalldatetime" : Return "DATETIME"
            Case "money" : Return "DECIMAL(19,4)"
            Case "uniqueidentifier" : Return "CHAR(36)"
            Case "varbinary", "binary", "image" : Return "BINARY" & size
            Case Else : Return t
        End Select
    End Function

    ''' <summary>Replaces each call NAME(args) by what make returns for its top-level arguments.</summary>
    Private Function Calls(s As String, name As String, make As Func(Of List(Of String), String)) As String
        Dim re As New Regex("\b" & name & "\s*\(", RO)
        Dim start = 0
        Do
            Dim m = re.Match(s, start)
            If Not m.Success Then Return s
            Dim args As New List(Of String), depth = 0, argStart = m.Index + m.Length, i = argStart
            Do While i < s.Length
                Dim c = s(i)
                If c = "("c Then
                    depth += 1
                ElseIf c = ")"c Then
                    If depth = 0 Then Exit Do
                    depth -= 1
                ElseIf c = ","c AndAlso depth = 0 Then
                    args.Add(s.Substring(argStart, i - argStart)) : argStart = i + 1
                End If
                i += 1
            Loop
            If i >= s.Length Then Return s
            args.Add(s.Substring(argStart, i - argStart))
            Dim repl = make(args)
            s = s.Substring(0, m.Index) & repl & s.Substring(i + 1)
            start = m.Index + If(repl.StartsWith(name, StringComparison.OrdinalIgnoreCase), name.Length, 0)
        Loop
    End Function

    ''' <summary>SELECT [DISTINCT] TOP n ... becomes SELECT [DISTINCT] ... LIMIT n at the end of that SELECT.</summary>
    Private Function Top(s As String) As String
        Dim re As New Regex("\bSELECT(\s+DISTINCT)?\s+TOP\s*\(?\s*(\d+|@\w+)\s*\)?\s", RO)
        Do
            Dim m = re.Match(s)
            If Not m.Success Then Return s
            Dim depth = 0, i = m.Index + m.Length
            Do While i < s.Length
                Dim c = s(i)
                If c = "("c Then depth += 1
                If c = ")"c Then depth -= 1
                If depth < 0 OrElse (depth = 0 AndAlso c = ";"c) Then Exit Do
                i += 1
            Loop
            Dim body = "SELECT" & m.Groups(1).Value & " " & s.Substring(m.Index + m.Length, i - m.Index - m.Length).TrimEnd() & " LIMIT " & m.Groups(2).Value
            ' MariaDB takes no LIMIT in an IN (...) subquery: wrap it in a derived table.
            If depth < 0 AndAlso Regex.IsMatch(s.Substring(0, m.Index), "\bIN\s*\(\s*$", RO) Then body = "SELECT * FROM (" & body & ") AS top_sub"
            s = s.Substring(0, m.Index) & body & s.Substring(i)
        Loop
    End Function
End Module
