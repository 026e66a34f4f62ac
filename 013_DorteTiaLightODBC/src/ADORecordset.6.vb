' Backs the recordset's change events and its teardown, and parses a multi-table SELECT into one
' single-table SELECT per source table for batch updates. That split is cached against the command
' text until close-time cleanup clears it. RecordsetSaveHelper carries a recordset's data table,
' schema table, filter and sort to and from a stream, either as XML or as four binary-formatted
' objects, and it picks the format when loading a file by the file's first bytes. ADOStream keeps
' its content in a MemoryStream whose presence is its open state, reads and writes raw bytes, and
' converts text through the encoding named by Charset. The enums and delegates that follow give
' ADODB constant sets and event handler shapes used across the library.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports DorteTia.VB6Library
Imports System.Data.Common
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class ADORecordset
    Inherits ADOElementBase

    ''' <summary>
    ''' Raises WillChangeRecordset so handlers can veto the change through the ByRef status. On a
    ''' veto the caller sees adStatusErrorsOccurred, RecordsetChangeComplete is raised with a
    ''' cancellation error and adStatusCancel, and only then is ADOException.OperationWasCanceled
    ''' called, so a vetoing handler still receives the completion event first.
    ''' </summary>
    Protected Sub OnWillChangeRecordset(ByVal adReason As ADOEventReasonEnum, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        RaiseEvent WillChangeRecordset(adReason, adStatus, pRecordset)
        If adStatus = ADOEventStatusEnum.adStatusCancel Then
            adStatus = ADOEventStatusEnum.adStatusErrorsOccurred
            OnRecordsetChangeComplete(adReason, ADOException.CreateOperationWasCanceledError(), ADOEventStatusEnum.adStatusCancel, pRecordset)
            ADOException.OperationWasCanceled()
        End If
    End Sub

    Protected Sub OnRecordsetChangeComplete(ByVal adReason As ADOEventReasonEnum, ByVal pError As ADOError, ByVal adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        RaiseEvent RecordsetChangeComplete(adReason, pError, adStatus, pRecordset)
    End Sub

    ''' <summary>
    ''' Managed cleanup runs only when disposing is True and the AppDomain is not being unloaded:
    ''' the recordset unregisters from its connection through RemoveChildRecordset, then drops
    ''' cursor state and fields. The base Dispose runs in every case.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not AppDomain.CurrentDomain.IsFinalizingForUnload Then
                If Not m_ActiveConnection Is Nothing Then m_ActiveConnection.RemoveChildRecordset(Me)
                m_ActiveConnection = Nothing
                CleanupCloseVariables()
                m_Fields = Nothing
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Releases the ADO.NET objects behind the open cursor and returns the bookkeeping below to its
    ''' unopened values: references become Nothing and the three counts become -1. Clearing
    ''' SaveSplitMultiTableSelect here also drops the cached result of SplitMultiTableSelect, so
    ''' after a close the same SQL is parsed again.
    ''' </summary>
    Private Sub CleanupCloseVariables()
        If Not m_DataAdapter Is Nothing Then m_DataAdapter.Dispose()
        If Not m_DataReader Is Nothing Then m_DataReader.Close()
        If Not m_DataView Is Nothing Then m_DataView.Dispose()
        If Not m_DataTable Is Nothing Then m_DataTable.Dispose()
        If Not SchemaTable Is Nothing Then SchemaTable.Dispose()
        If Not ResyncTable Is Nothing Then ResyncTable.Dispose()
        m_DataAdapter = Nothing
        m_DataReader = Nothing
        m_DataView = Nothing
        m_DataTable = Nothing
        SchemaTable = Nothing
        ResyncTable = Nothing
        m_CursorHandle = Nothing
        m_RecordCount = -1
        CursorRowCount = -1
        AffectRecords = -1
        m_CurrentDataViewRow = Nothing
        m_CurrentResyncTableRow = Nothing
        EditInProgress = Nothing
        ColumnAllowDBNull = Nothing
        SqlCommandIndex = Nothing
        SavedDestination = Nothing
        SaveSplitMultiTableSelect = Nothing
    End Sub

    Public Property DisposeRecordsetOnClose As Boolean
        Get
            Return m_DisposeRecordsetOnClose
        End Get
        Set(ByVal value As Boolean)
            m_DisposeRecordsetOnClose = value
        End Set
    End Property

    ''' <summary>
    ''' Turns a SELECT over comma-listed or joined tables into one SELECT per table that holds only
    ''' that table's selected columns. Through the ByRef arrays it returns the table names and one
    ''' auto-increment column entry per table, added in the order the tables are enumerated. It
    ''' returns Nothing when the statement is not a SELECT, has no FROM, uses a column qualifier
    ''' that matches no table alias, or has an unqualified column that no table owns. A UNION raises
    ''' SyntaxErrorException.
    ''' </summary>
    Public Function SplitMultiTableSelect(ByVal sql As String, ByVal checkCachedValue As Boolean, ByRef tableNames() As String, ByRef autoIncrFieldNames() As String) As String()
        ' Cache hit: the same command text as the last successful parse, with its split still
        ' stored, hands back the stored arrays unchanged.
        If sql = SaveCommandText AndAlso Not SaveSplitMultiTableSelect Is Nothing Then
            tableNames = SaveTableNames
            autoIncrFieldNames = SaveAutoIncrFieldNames
            Return SaveSplitMultiTableSelect
        ElseIf checkCachedValue Then
            ' When the caller asked only for a cached answer, a miss returns Nothing without
            ' querying the database or touching the ByRef arrays.
            Return Nothing
        Else
            Dim tok As String() = GetSqlTokens(sql, False).ToArray, c As Integer = tok.Length
            If Not IsAnyOf(tok(0), "select") Then Return Nothing ' this is not a SELECT statement
            Dim i As Integer = 1
            ' DISTINCT is skipped, and TOP is skipped together with the token after it, so SELECT
            ' DISTINCT TOP 10 a starts the column scan at a (index 4).
            If IsAnyOf(tok(i), "distinct") Then i += 1
            If IsAnyOf(tok(i), "top") Then i += 2
            ' tablesByAlias maps each FROM alias to its table name; allColumns maps a qualifier to
            ' the column entries written with it; withoutTableColumns maps each unqualified column
            ' to its entry. An entry is either the column text alone or "column As alias".
            Dim tablesByAlias As New StringDictionary(Of String)
            Dim allColumns As New StringDictionary(Of List(Of String))
            Dim withoutTableColumns As New StringDictionary(Of String)
            Do While i < c AndAlso Not IsAnyOf(tok(i), "from")
                Dim col As String = DropSquareBrackets(tok(i)), colAlias As String = Nothing
                i += 1
                If col = "," Then Continue Do
                ' A token that starts with a dot continues the previous name, so a qualifier and
                ' its column given as separate tokens are rejoined into o.Id.
                If i < c AndAlso tok(i).StartsWith(".") Then
                    col &= DropSquareBrackets(tok(i))
                    i += 1
                End If
                ' A quoted name followed by = is the alias = expression form. It is skipped with
                ' its expression up to the next comma or FROM and takes no part in the split.
                If col.StartsWith("'") AndAlso col.EndsWith("'") AndAlso i + 1 < c AndAlso tok(i) = "=" Then
                    i = AdvanceSqlTokenIndex(tok, i, {",", "from"})
                    Continue Do
                ElseIf i < c AndAlso IsAnyOf(tok(i), ",", "from") Then
                    colAlias = col
                ElseIf i + 1 < c AndAlso IsAnyOf(tok(i + 1), ",", "from") Then
                    ' Alias without AS: o.Id OrderId becomes the entry "o.Id As OrderId", and the
                    ' alias token is consumed.
                    colAlias = String.Format("{0} As {1}", col, tok(i))
                    i += 1
                ElseIf i + 2 < c AndAlso IsAnyOf(tok(i), "as") AndAlso IsAnyOf(tok(i + 2), ",", "from") Then
                    colAlias = String.Format("{0} As {1}", col, tok(i + 1))
                    i += 2
                Else
                    ' Anything else, such as a function call or arithmetic, is skipped to the next
                    ' comma or FROM and left out of every per-table SELECT.
                    i = AdvanceSqlTokenIndex(tok, i, {",", "from"})
                    Continue Do
                End If
                ' The qualifier decides ownership: c.Name goes into allColumns under c, while Name
                ' waits in withoutTableColumns until a table's schema claims it. Names with more
                ' than one dot are dropped here.
                Dim parts() As String = col.Split("."c)
                If parts.Length = 1 Then
                    withoutTableColumns.Add(col, colAlias)
                ElseIf parts.Length = 2 Then
                    Dim columnList As List(Of String) = Nothing
                    If Not allColumns.TryGetValue(parts(0), columnList) Then
                        columnList = New List(Of String)
                        allColumns.Add(parts(0), columnList)
                    End If
                    columnList.Add(colAlias)
                End If
            Loop
            ' With no token after FROM there is no table to split.
            If i + 1 >= c Then Return Nothing ' SELECT statement without FROM
            i += 1
            ' Walks the table list until the clause that ends it; "order by" is compared as a
            ' single token.
            Do While i < c AndAlso Not IsAnyOf(tok(i), "where", "group", "order by", "union")
                Dim tableName As String = DropSquareBrackets(tok(i))
                ' Rejoins a dotted table name whichever side of a token its dot sits on, so the
                ' tokens dbo. + Orders or dbo + .Orders both give dbo.Orders.
                Do
                    If tableName.EndsWith(".") AndAlso i + 1 < c Then
                        i += 1
                        tableName &= DropSquareBrackets(tok(i))
                    ElseIf i + 1 < c AndAlso tok(i + 1).StartsWith(".") Then
                        i += 1
                        tableName &= DropSquareBrackets(tok(i))
                    Else
                        Exit Do
                    End If
                Loop
                ' The alias is the token after AS, otherwise the next token when it is not a join
                ' or clause keyword, otherwise the last part of a dotted name, otherwise the name
                ' itself. For example, dbo.Orders with no alias is keyed as Orders.
                Dim tableAlias As String = tableName
                If i + 2 < c AndAlso IsAnyOf(tok(i + 1), "as") Then ' "As" is optional
                    i += 2
                    tableAlias = tok(i)
                ElseIf i + 1 < c AndAlso Not IsAnyOf(tok(i + 1), "on", "where", "group", "order by", "union", "left", "right", "outer", "inner", "full", "cross", "join") Then
                    i += 1
                    tableAlias = tok(i)
                ElseIf tableName.Contains(".") Then
                    Dim parts() As String = tableName.Split("."c)
                    tableAlias = parts(parts.Length - 1)
                End If
                tablesByAlias.Add(tableAlias, tableName)
                i += 1
                ' After a comma the next table follows directly. Otherwise ON conditions and join
                ' modifiers are skipped up to the next JOIN or closing clause, and a JOIN is
                ' stepped over so its table is read next.
                If i < c AndAlso tok(i) = "," Then
                    i += 1
                    Continue Do
                Else
                    i = AdvanceSqlTokenIndex(tok, i, {"where", "group", "order by", "union", "join"})
                    If i < c AndAlso IsAnyOf(tok(i), "join") Then i += 1
                End If
            Loop
            If i < c AndAlso IsAnyOf(tok(i), "union") Then Throw New SyntaxErrorException("UpdateBatch doesn't support queries containing the UNION keyword.")
            ' SELECT * puts "*" among the unqualified columns, which makes every column of every
            ' table part of that table's SELECT.
            Dim allTableColumns As Boolean = withoutTableColumns.ContainsKey("*")
            Dim autoIncrFields As New List(Of String)
            For Each k As KeyValuePair(Of String, String) In tablesByAlias
                Dim tableAlias As String = k.Key, tableName As String = k.Value
                ' A table with no qualified columns still gets an empty list, so the count check
                ' further down compares aliases one to one.
                If Not allColumns.ContainsKey(tableAlias) Then
                    allColumns.Add(tableAlias, New List(Of String))
                End If
                ' WHERE 1=0 with SchemaOnly fetches only column metadata, and KeyInfo asks for key
                ' details in the schema table. A dotted name is quoted part by part, so dbo.Orders
                ' becomes [dbo].[Orders].
                Dim sql2 As String = String.Format("SELECT * FROM [{0}] WHERE 1=0", tableName.Replace(".", "].["))
                Using r As DbDataReader = ActiveADOConnection.ServiceConnection.CreateEnrollCommand(sql2, CommandType.Text).ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
                    For col As Integer = 0 To r.FieldCount - 1
                        ' Stops scanning column names once every unqualified column is placed and
                        ' there is no *; the auto-increment lookup below still runs.
                        If withoutTableColumns.Count = 0 AndAlso Not allTableColumns Then Exit For
                        Dim columnName As String = r.GetName(col)
                        If allTableColumns Then
                            If Not allColumns(tableAlias).Contains(columnName) Then
                                allColumns(tableAlias).Add(columnName)
                            End If
                        ElseIf withoutTableColumns.ContainsKey(columnName) Then
                            Dim columnAlias As String = withoutTableColumns(columnName)
                            allColumns(tableAlias).Add(columnAlias)
                            withoutTableColumns.Remove(columnName)
                        End If
                    Next
                    ' Takes only the first auto-increment column. If there is none, or reading the
                    ' schema table throws, this table's entry is Nothing, which keeps exactly one
                    ' entry per table.
                    Dim columnAutoIncr As String = Nothing
                    Try
                        With r.GetSchemaTable
                            For Each r2 As DataRow In .Rows
                                If CBool(r2("IsAutoIncrement")) Then
                                    columnAutoIncr = CStr(r2("ColumnName"))
                                    Exit For
                                End If
                            Next
                        End With
                    Catch ex As Exception
                    End Try
                    autoIncrFields.Add(columnAutoIncr)
                End Using
            Next
            ' An unqualified column that no table has makes the split impossible.
            If withoutTableColumns.Count > 0 AndAlso Not allTableColumns Then Return Nothing
            ' A qualifier that is not a FROM alias added an extra key to allColumns, so the two
            ' counts differ.
            If tablesByAlias.Count <> allColumns.Count Then Return Nothing
            Dim arr As New List(Of String)
            For Each key As KeyValuePair(Of String, String) In tablesByAlias
                Dim tableAlias As String = key.Key, tableName As String = key.Value
                Dim columnAliasList As List(Of String) = allColumns(tableAlias)
                ' Builds each per-table SELECT. For FROM Orders o JOIN Customers c with entries
                ' o.Id and c.Name As CName, this gives SELECT [Id] FROM [Orders] AS o and SELECT
                ' [Name] AS CName FROM [Customers] AS c.
                Dim sql2 As New StringBuilder, temp As String = "SELECT"
                For Each columnAlias As String In columnAliasList
                    ' Only the last dotted part of a column is kept, because the table's own FROM
                    ' replaces the qualifier; the text after " As " becomes the output alias.
                    Dim j As Integer = columnAlias.IndexOf(" As ")
                    If j < 0 Then
                        Dim parts() As String = columnAlias.Split("."c)
                        sql2.AppendFormat("{0} [{1}]", temp, parts(parts.Length - 1))
                    Else
                        Dim parts() As String = columnAlias.Substring(0, j).Split("."c)
                        sql2.AppendFormat("{0} [{1}] AS {2}", temp, parts(parts.Length - 1), columnAlias.Substring(j + 4))
                    End If
                    temp = ","
                Next
                sql2.AppendFormat(" FROM [{0}]", tableName)
                ' The alias is appended only when IsAnyOf finds it differs from the table name.
                If Not IsAnyOf(tableName, tableAlias) Then
                    sql2.AppendFormat(" AS {0}", tableAlias)
                End If
                arr.Add(sql2.ToString)
            Next
            tableNames = tablesByAlias.Values.ToArray
            autoIncrFieldNames = autoIncrFields.ToArray
            ' Stores the result with its command text so the next call with the same SQL returns
            ' it without another schema query.
            SaveCommandText = sql
            SaveSplitMultiTableSelect = arr.ToArray
            SaveTableNames = tableNames
            SaveAutoIncrFieldNames = autoIncrFieldNames
            Return SaveSplitMultiTableSelect
        End If
    End Function

    ''' <summary>
    ''' Conversions route through VB6Variant's generic helpers so a recordset can be assigned to and
    ''' from a variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As ADORecordset
        Return VB6Variant.ConvertToType(Of ADORecordset)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADORecordset) As VB6Variant
        Return VB6Variant.ConvertFromType(Of ADORecordset)(obj)
    End Operator

    ''' <summary>
    ''' Snapshot of a recordset's saved state. Both serializers write and read these four public
    ''' fields, and ToRecordset pushes them back onto a recordset.
    ''' </summary>
    Public Class RecordsetSaveHelper

        Public DataTable As DataTable
        Public SchemaTable As DataTable
        Public Filter As Object
        Public Sort As String

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' An inactive filter is saved as 0 and a missing sort as an empty string, so a restored
        ''' recordset gets a plain no-filter value and an empty sort.
        ''' </summary>
        Public Sub FromRecordset(ByVal rs As ADORecordset, ByVal table As DataTable)
            DataTable = table
            SchemaTable = rs.GetSchemaTable(Nothing, Nothing)
            Filter = rs.Filter
            Sort = rs.Sort
            If Not rs.IsFilterActive Then Filter = 0
            If Sort Is Nothing Then Sort = ""
        End Sub

        Public Sub ToRecordset(ByVal rs As ADORecordset)
            rs.DataTable = DataTable
            rs.SchemaTable = SchemaTable
            ' Filter is converted back to the VB6 variant form that the recordset's Filter
            ' property takes.
            rs.Filter = ADOHelpers.ToVB6VariantType(Filter)
            rs.Sort = Sort
        End Sub

        Public Sub SerializeToXML(ByVal stream As IO.Stream)
            ' Serializes the public fields under this default XML namespace; DeserializeFromXML
            ' must use the same namespace to read the file back.
            Dim xmlSerializer As New XmlSerializer(MyClass.GetType, "DorteTia.ADOLibrary.ADORecordset")
            xmlSerializer.Serialize(stream, Me)
        End Sub

        Public Sub SerializeToBinary(ByVal stream As IO.Stream)
            ' Writes four objects in a fixed order. DeserializeFromBinary reads them back in that
            ' same order, so the two methods must change together.
            Dim formater As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            formater.Serialize(stream, DataTable)
            formater.Serialize(stream, SchemaTable)
            formater.Serialize(stream, Filter)
            formater.Serialize(stream, Sort)
        End Sub

        Public Sub DeserializeFromFile(ByVal filename As String)
            Using stream As New IO.FileStream(filename, IO.FileMode.Open)
                ' A file under 10 bytes is rejected before any format is tried.
                If stream.Length < 10 Then Throw New ArgumentException("File too short")
                Dim buffer(10) As Byte
                stream.Read(buffer, 0, 4)
                stream.Position = 0
                ' A file starting with <?xm is read as XML first and, if that throws, re-read from
                ' the start as binary. Any other file goes straight to the binary reader.
                If buffer(0) = Asc("<"c) AndAlso buffer(1) = Asc("?"c) AndAlso buffer(2) = Asc("x"c) AndAlso buffer(3) = Asc("m"c) Then
                    Try
                        DeserializeFromXML(stream)
                    Catch ex As Exception
                        stream.Position = 0
                        DeserializeFromBinary(stream)
                    End Try
                Else
                    DeserializeFromBinary(stream)
                End If
            End Using
        End Sub

        Public Sub DeserializeFromXML(ByVal stream As IO.Stream)
            Dim xmlSerializer As New XmlSerializer(MyClass.GetType, "DorteTia.ADOLibrary.ADORecordset")
            ' XmlSerializer builds a new helper instance, so its fields are copied into this one.
            Dim rs As RecordsetSaveHelper = xmlSerializer.Deserialize(stream)
            Me.DataTable = rs.DataTable
            Me.SchemaTable = rs.SchemaTable
            Me.Filter = rs.Filter
            Me.Sort = rs.Sort
        End Sub

        Public Sub DeserializeFromBinary(ByVal stream As IO.Stream)
            Dim formater As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' The binder rejects any type that SerializeToBinary does not write with a
            ' SerializationException.
            formater.Binder = New RecordsetSaveBinder()
            DataTable = formater.Deserialize(stream)
            SchemaTable = formater.Deserialize(stream)
            Filter = formater.Deserialize(stream)
            Sort = formater.Deserialize(stream)
        End Sub

        'only the types that make up a saved recordset (its tables with the Version that a DataTable
        'writes, a numeric or text Filter and the Sort text) may be deserialized
        Private NotInheritable Class RecordsetSaveBinder
            Inherits Runtime.Serialization.SerializationBinder

            Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
                ' Types are matched by full name only and the assembly name is ignored, so a file
                ' saved under another framework version still binds.
                Dim allowed As Type() = {GetType(DataTable), GetType(Version), GetType(Integer), GetType(String)}
                For Each t As Type In allowed
                    If t.FullName = typeName Then Return t
                Next
                Throw New Runtime.Serialization.SerializationException("Unexpected type in recordset data: " & typeName)
            End Function
        End Class

    End Class

End Class


''' <summary>
''' Stream object held in memory: State is open exactly while the MemoryStream exists, Open creates
''' an empty one and Close discards it. Every byte operation works at the MemoryStream's current
''' position.
''' </summary>
<System.Runtime.InteropServices.ProgId("ADOLibrary.Stream")>
<VB6Object("ADODB.Stream")>
Public Class ADOStream

    Friend Stream As IO.MemoryStream
    Private Reader As System.IO.StreamReader
    Private Writer As System.IO.StreamWriter

    Private Sub CheckIsOpen()
        If (State And ADOObjectStateEnum.adStateOpen) = 0 Then ADOException.ObjectIsClosed()
    End Sub

    Private Sub CheckIsClosed()
        If (State And ADOObjectStateEnum.adStateOpen) <> 0 Then ADOException.ObjectIsOpen()
    End Sub

    ''' <summary>
    ''' Accepted names are Unicode, Ascii and utf-8 in any letter case. Each is passed to
    ''' Encoding.GetEncoding, where Unicode means UTF-16 little-endian, so one character takes two
    ''' bytes.
    ''' </summary>
    Private m_Charset As String = "Unicode"

    Public Property Charset As String
        Get
            Return m_Charset
        End Get
        Set(ByVal value As String)
            value = ADOHelpers.FixNullString(value)
            If Not System.Text.RegularExpressions.Regex.IsMatch(value, "^(Unicode|Ascii|utf-8)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then ADOException.WrongArgument()
            m_Charset = value
        End Set
    End Property

    Private m_LineSeparator As ADOLineSeparatorEnum = ADOLineSeparatorEnum.adCRLF

    Public Property LineSeparator As ADOLineSeparatorEnum
        Get
            Return m_LineSeparator
        End Get
        Set(value As ADOLineSeparatorEnum)
            m_LineSeparator = value
        End Set
    End Property

    Private m_Mode As ADOConnectModeEnum = ADOConnectModeEnum.adModeUnknown

    Public Property Mode As ADOConnectModeEnum
        Get
            Return m_Mode
        End Get
        Set(value As ADOConnectModeEnum)
            m_Mode = value
        End Set
    End Property

    Private m_Type As ADOStreamTypeEnum = ADOStreamTypeEnum.adTypeText

    Public Property Type As ADOStreamTypeEnum
        Get
            Return m_Type
        End Get
        Set(value As ADOStreamTypeEnum)
            m_Type = value
        End Set
    End Property

    ''' <summary>
    ''' Open or closed is derived only from whether the MemoryStream exists; there is no separate
    ''' flag.
    ''' </summary>
    Public ReadOnly Property State As ADOObjectStateEnum
        Get
            If Stream Is Nothing Then
                Return ADOObjectStateEnum.adStateClosed
            Else
                Return ADOObjectStateEnum.adStateOpen
            End If
        End Get
    End Property

    Public ReadOnly Property EOS As Boolean
        Get
            CheckIsOpen()
            ' True once the position reaches or passes the end, e.g. at position 10 in a 10-byte
            ' stream.
            Return Stream.Position >= Stream.Length
        End Get
    End Property

    Public Property Position As Integer
        Get
            CheckIsOpen()
            Return Stream.Position
        End Get
        Set(value As Integer)
            CheckIsOpen()
            Stream.Position = value
        End Set
    End Property

    Public ReadOnly Property Size As Integer
        Get
            CheckIsOpen()
            Return Stream.Length
        End Get
    End Property

    Public Sub Cancel()
        VB6Errors.UnsupportedMember(Me, "The Stream.Cancel method isn't supported.")
    End Sub

    ''' <summary>
    ''' Closing drops the buffer, so State reports closed and Open may be called again; any content
    ''' not saved to a file is gone.
    ''' </summary>
    Public Sub Close()
        CheckIsOpen()
        Stream.Close()
        Stream = Nothing
    End Sub

    Public Sub Flush()
        CheckIsOpen()
        Stream.Flush()
    End Sub

    ''' <summary>
    ''' The new buffer is empty whatever source, mode or options are passed, and a user name or
    ''' password raises ArgumentException.
    ''' </summary>
    Public Sub Open(Optional source As Object = Nothing, Optional mode As ADOConnectModeEnum = ADOConnectModeEnum.adModeUnknown, Optional options As ADOStreamOpenOptionsEnum = ADOStreamOpenOptionsEnum.adOpenStreamUnspecified, _
                    Optional userName As String = Nothing, Optional password As String = Nothing)
        source = ADOHelpers.GetRealValue(source)
        CheckIsClosed()
        If Not ((userName Is Nothing) AndAlso (password Is Nothing)) Then Throw New ArgumentException("Username and Password optional arguments aren't supported.")
        Stream = New System.IO.MemoryStream
    End Sub

    Public Sub LoadFromFile(fileName As String)
        CheckIsOpen()
        ' Replaces the open buffer with the whole file, positioned at 0; the stream must already
        ' be open.
        Stream = New System.IO.MemoryStream(System.IO.File.ReadAllBytes(fileName))
    End Sub

    Public Sub SaveToFile(fileName As String, Optional options As ADOSaveOptionsEnum = ADOSaveOptionsEnum.adSaveCreateNotExist)
        CheckIsOpen()
        ' With adSaveCreateNotExist an existing file raises WriteToFileFailed; any other option
        ' deletes the file and rewrites it. The entire buffer is written, whatever the current
        ' position.
        If System.IO.File.Exists(fileName) Then
            If options = ADOSaveOptionsEnum.adSaveCreateNotExist Then
                ADOException.WriteToFileFailed()
            Else
                System.IO.File.Delete(fileName)
            End If
        End If
        System.IO.File.WriteAllBytes(fileName, Stream.ToArray())
    End Sub

    ''' <summary>
    ''' charNumber counts bytes. With -1 the whole source buffer is written at the destination's
    ''' position and the source position does not move. A positive count copies up to that many
    ''' bytes from the source position onward and advances it, and 0 copies nothing.
    ''' </summary>
    Public Sub CopyTo(destStream As ADOStream, Optional charNumber As Integer = -1)
        If destStream Is Nothing OrElse destStream.Stream Is Nothing OrElse charNumber < -1 Then
            ADOException.WrongArgument()
        End If
        If charNumber = -1 Then
            Stream.WriteTo(destStream.Stream)
        ElseIf charNumber > 0 Then
            Dim buffer(charNumber - 1) As Byte
            Dim count As Integer = Stream.Read(buffer, 0, charNumber)
            destStream.Stream.Write(buffer, 0, count)
        End If
    End Sub

    Public Function Read(Optional numBytes As Integer = -1) As Object
        CheckIsOpen()
        If Stream Is Nothing Then Return Nothing
        ' Bytes left after the position: length 10 and position 4 give 6, so both Read(20) and
        ' Read() return 6 bytes. A request larger than what is left, when nothing is left, returns
        ' Nothing, while Read() at the end returns an empty array.
        Dim dif As Integer = Stream.Length - Position
        If numBytes < 0 Then
            numBytes = dif
        ElseIf numBytes > dif Then
            numBytes = dif
            If numBytes <= 0 Then Return Nothing
        End If
        Dim buffer(numBytes - 1) As Byte
        Stream.Read(buffer, 0, numBytes)
        Return buffer
    End Function

    Public Sub Write(buffer As Object)
        CheckIsOpen()
        If Stream Is Nothing Then Exit Sub
        ' Only a byte array, after unwrapping the variant, is written; any other value is ignored
        ' without error.
        Dim buffer2 As Byte() = TryCast(ADOHelpers.FromVB6VariantType(buffer), Byte())
        If buffer2 Is Nothing Then Exit Sub
        Stream.Write(buffer2, 0, buffer2.Length)
    End Sub

    Public Sub SetEOS()
        ' Truncates the buffer at the current position, dropping everything after it.
        Stream.SetLength(Stream.Position)
    End Sub

    ''' <summary>
    ''' Decodes all remaining bytes, then moves the position back by the byte size of the characters
    ''' not returned. With utf-8 and héllo remaining (6 bytes), ReadText(2) returns hé and leaves
    ''' the position 3 bytes in, just after é.
    ''' </summary>
    Public Function ReadText(Optional numChars As Integer = -1) As String
        CheckIsOpen()
        Dim buffer() As Byte = Read(-1)
        Dim enc As Encoding = Encoding.GetEncoding(m_Charset)
        Dim text As String = enc.GetString(buffer)
        If numChars >= 0 AndAlso numChars < text.Length Then
            Stream.Position -= enc.GetByteCount(text.Substring(numChars))
            text = text.Substring(0, numChars)
        End If
        Return text
    End Function

    Public Sub SkipLine()

    End Sub

    Public Sub WriteText(data As String, Optional options As ADOStreamWriteEnum = ADOStreamWriteEnum.adWriteChar)
        CheckIsOpen()
        If options <> ADOStreamWriteEnum.adWriteChar Then
            ' Any option other than adWriteChar appends a line separator. adCRLF is written as the
            ' two characters CR and LF, and any other separator as the single character whose code
            ' is the enum's value.
            data &= If(m_LineSeparator = ADOLineSeparatorEnum.adCRLF, vbCrLf, CStr(ChrW(CInt(m_LineSeparator))))
        End If
        ' The text is encoded with the current Charset and written at the current position through
        ' Write, which may overwrite existing bytes.
        Dim buffer() As Byte = Encoding.GetEncoding(m_Charset).GetBytes(data)
        Write(buffer)
    End Sub

    ''' <summary>
    ''' Conversions route through VB6Variant's generic helpers so a stream can be assigned to and
    ''' from a variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As ADOStream
        Return VB6Variant.ConvertToType(Of ADOStream)(var)
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ADOStream) As VB6Variant
        Return VB6Variant.ConvertFromType(Of ADOStream)(obj)
    End Operator

End Class


<VB6Object("ADODB.ADCPROP_ASYNCTHREADPRIORITY_ENUM")>
Public Enum ADOADCPROP_ASYNCTHREADPRIORITY_ENUM
    adPriorityLowest = 1
    adPriorityBelowNormal = 2
    adPriorityNormal = 3
    adPriorityAboveNormal = 4
    adPriorityHighest = 5
End Enum

<VB6Object("ADODB.ADCPROP_AUTORECALC_ENUM")>
Public Enum ADOADCPROP_AUTORECALC_ENUM
    adRecalcUpFront = 0
    adRecalcAlways = 1
End Enum

<VB6Object("ADODB.ADCPROP_UPDATECRITERIA_ENUM")>
Public Enum ADOADCPROP_UPDATECRITERIA_ENUM
    adCriteriaKey = 0
    adCriteriaAllCols = 1
    adCriteriaUpdCols = 2
    adCriteriaTimeStamp = 3
End Enum

<VB6Object("ADODB.ADCPROP_UPDATERESYNC_ENUM")>
Public Enum ADOADCPROP_UPDATERESYNC_ENUM
    adResyncNone = 0
    adResyncAutoIncrement = 1
    adResyncConflicts = 2
    adResyncUpdates = 4
    adResyncInserts = 8
    ''' <summary>
    ''' adResyncAll combines the other flags: 1 Or 2 Or 4 Or 8 = 15.
    ''' </summary>
    adResyncAll = 15
End Enum

<VB6Object("ADODB.AffectEnum")>
Public Enum ADOAffectEnum
    adAffectCurrent = 1
    adAffectGroup = 2
    adAffectAll = 3
    adAffectAllChapters = 4
End Enum

''' <summary>
''' Handler shape for the transaction-begun event; adStatus is ByRef so a handler can change the
''' status the raiser reads back.
''' </summary>
Public Delegate Sub ADOBeginTransCompleteEventHandler(ByVal transactionLevel As Integer, ByVal pError As ADOError, ByRef adStatus As ADOEventStatusEnum, ByVal pConnection As ADOConnection)

<VB6Object("ADODB.BookmarkEnum")>
Public Enum ADOBookmarkEnum
    adBookmarkCurrent = 0
    adBookmarkFirst = 1
    adBookmarkLast = 2
End Enum

<VB6Object("ADODB.CommandTypeEnum")>
Public Enum ADOCommandTypeEnum
    ''' <summary>
    ''' Each value is a separate bit, so adCmdUnknown (&amp;H8) does not overlap the other command
    ''' types.
    ''' </summary>
    adCmdUnknown = &H8
    adCmdText = &H1
    adCmdTable = &H2
    adCmdStoredProc = &H4
    adCmdFile = &H100
    adCmdTableDirect = &H200
End Enum

<VB6Object("ADODB.CompareEnum")>
Public Enum ADOCompareEnum
    adCompareLessThan = 0
    adCompareEqual = 1
    adCompareGreaterThan = 2
    adCompareNotEqual = 3
    adCompareNotComparable = 4
End Enum

<VB6Object("ADODB.ConnectModeEnum")>
Public Enum ADOConnectModeEnum
    adModeUnknown = 0
    adModeRead = &H1
    adModeWrite = &H2
    ''' <summary>
    ''' adModeReadWrite is Read Or Write (1 Or 2 = 3), and adModeShareExclusive is DenyRead Or
    ''' DenyWrite (4 Or 8 = &amp;HC).
    ''' </summary>
    adModeReadWrite = &H3
    adModeShareDenyRead = &H4
    adModeShareDenyWrite = &H8
    adModeShareExclusive = &HC
    adModeShareDenyNone = &H10
    adModeRecursive = &H400000
End Enum

<VB6Object("ADODB.ConnectOptionEnum")>
Public Enum ADOConnectOptionEnum
    adConnectUnspecified = -1
    adAsyncConnect = &H10
End Enum

<VB6Object("ADODB.ConnectPromptEnum")>
Public Enum ADOConnectPromptEnum
    adPromptAlways = 1
    adPromptComplete = 2
    adPromptCompleteRequired = 3
    adPromptNever = 4
End Enum

''' <summary>
''' Handler shape shared by connection events; adStatus is ByRef so a handler can change the status
''' the raiser reads back.
''' </summary>
Public Delegate Sub ADOConnectionEventHandler(ByVal pError As ADOError, ByRef adStatus As ADOEventStatusEnum, ByVal pConnection As ADOConnection)
