' Part of an ADO-style recordset built over ADO.NET. It appends long-field chunks, copies a
' recordset into a detached standalone one, and builds field metadata from either a data reader's
' schema table or the Fields collection. It also answers state questions (open, updatable, cursor
' kind, active filter), which the Check* routines turn into ADOException errors. SchemaTable is
' shared state: GetSchemaTable fills it once, and later calls, including sp_cursorfetch, reuse it.
' Server cursors are driven through the sp_cursoropen, sp_cursorfetch, sp_cursor and
' sp_cursorclose stored procedures, whose commands come from CreateDBCommand, so output parameters
' are read by position from index 1.
Imports DorteTia.VB6Library
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports vb = Microsoft.VisualBasic
Imports System.Threading
Imports System.Data.Common
Imports System.Data

Partial Public Class ADORecordset
    Inherits ADOElementBase


    ''' <summary>
    ''' Appends a chunk to a text or binary field of the current row, so the recordset must be
    ''' updatable and the row not deleted. A null or DBNull current value is simply replaced by the
    ''' chunk. A Nothing chunk leaves the value as it was, though it is still written back.
    ''' </summary>
    Friend Sub AppendLongFieldChunk(fieldIndex As Integer, data As Object)
        CheckIsUpdatable()
        CheckRecordIsNotDeleted()
        data = ADOHelpers.GetRealValue(data)
        Dim oldValue As Object = GetCurrentRowField(fieldIndex)
        If data IsNot Nothing Then
            If oldValue Is Nothing OrElse oldValue.Equals(DBNull.Value) Then
                oldValue = data
            ElseIf oldValue.GetType IsNot data.GetType Then
                ADOException.WrongArgument()
            ElseIf TypeOf data Is String Then
                oldValue = oldValue.ToString + data.ToString
            ElseIf TypeOf data Is Byte() Then
                Dim newBuf() As Byte = CType(data, Byte())
                Dim oldBuf() As Byte = CType(oldValue, Byte())
                Dim len As Integer = oldBuf.Length
                ' Grows the old buffer and copies the chunk after it: 3 existing bytes plus a
                ' 2-byte chunk gives upper bound 4, i.e. 5 bytes, with the chunk copied at offset
                ' 3.
                ReDim Preserve oldBuf(len - 1 + newBuf.Length)
                Array.Copy(newBuf, 0, oldBuf, len, newBuf.Length)
                oldValue = oldBuf
            Else
                ' Only strings and byte arrays can be appended to a non-empty value.
                ADOException.WrongArgument()
            End If
        End If

        SetCurrentRowField(fieldIndex, oldValue)
    End Sub

    Public Property CommandBehavior As System.Data.CommandBehavior
        Get
            Return m_CommandBehavior
        End Get
        Set(value As System.Data.CommandBehavior)
            ' Values outside the CommandBehavior enum are rejected before being stored; Copy
            ' passes the stored value on to the new recordset.
            ADOHelpers.CheckEnumValue(value)
            m_CommandBehavior = value
        End Set
    End Property

    Public Property IgnoreDataSchema() As Boolean
        Get
            Return m_IgnoreDataSchema
        End Get
        Set(ByVal value As Boolean)
            m_IgnoreDataSchema = value
        End Set
    End Property

    Public Property BatchUpdatesSetAllValues() As Boolean
        Get
            Return m_BatchUpdatesSetAllValues
        End Get
        Set(ByVal value As Boolean)
            m_BatchUpdatesSetAllValues = value
        End Set
    End Property

    Public Property EnforceConstraintsOnLoad() As Boolean
        Get
            Return m_EnforceConstraintsOnLoad
        End Get
        Set(ByVal value As Boolean)
            m_EnforceConstraintsOnLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a standalone recordset from a copy of this one's rows, optionally limited to modified
    ''' rows and to a filter. A recordset without a DataTable counts as forward-only read-only and
    ''' is rejected first.
    ''' </summary>
    Public Function Copy(Optional ByVal marshalOption As ADOMarshalOptionsEnum = ADOMarshalOptionsEnum.adMarshalAll, Optional ByVal filter As String = Nothing) As ADORecordset

        If IsForwardOnlyReadOnly() Then
            ADOException.UnsupportedFilterAndSort()
        End If

        If DataTable Is Nothing Then
            ' no DataTable to copy: return an empty recordset
            Return New ADORecordset
        End If

        ' AndAlso binds tighter than OrElse, so this reads: filter is Nothing, or it is numeric
        ' and 0. In that case this recordset's own Filter is used, but only when it is a string;
        ' otherwise no filter applies.
        If filter Is Nothing OrElse IsNumeric(filter) AndAlso CInt(filter) = 0 Then
            filter = ""
            If TypeOf ADOHelpers.FromVB6VariantType(Me.Filter) Is String Then
                filter = CStr(Me.Filter)
            End If
        End If
        Dim dt As DataTable = DataTable
        If marshalOption = ADOMarshalOptionsEnum.adMarshalModifiedOnly Then
            ' GetChanges returns Nothing when no row has changed, so Clone supplies an empty table
            ' with the same columns instead.
            dt = DataTable.GetChanges
            If dt Is Nothing Then
                dt = DataTable.Clone
            End If
        End If
        ' Filtering and removing rows below works on this copy, so the source recordset's rows are
        ' left untouched.
        Dim newDataTable As DataTable = dt.Copy()

        If Not String.IsNullOrEmpty(filter) Then
            Try
                ' Any failure converting or applying the filter is reported as a wrong-argument
                ' error.
                newDataTable.DefaultView.RowFilter = ConvertFilterExpression(filter)
            Catch ex As Exception
                ADOException.WrongArgument()
            End Try
            ' Rows absent from the filtered view are removed. Walking backwards keeps the indexes
            ' of rows not yet visited valid while RemoveAt shifts later rows down.
            For i As Integer = newDataTable.Rows.Count - 1 To 0 Step -1
                If FindDataRow(newDataTable.DefaultView, newDataTable.Rows(i)) < 0 Then
                    newDataTable.Rows.RemoveAt(i)
                End If
            Next
        End If

        ' Cursor settings, connection, command, adapter and source are carried over as the same
        ' references or values, while the row data and ResyncTable are copies.
        Dim newRecordset As ADORecordset = New ADORecordset(Me.LibraryKind, Nothing)
        newRecordset.m_DataTable = newDataTable
        newRecordset.SchemaTable = SchemaTable       ' note that it's not a clone
        newRecordset.BaseCatalogName = BaseCatalogName
        If ResyncTable IsNot Nothing Then
            newRecordset.ResyncTable = ResyncTable.Copy
        End If
        newRecordset.m_CursorLocation = m_CursorLocation
        newRecordset.m_CursorType = m_CursorType
        newRecordset.m_LockType = m_LockType
        newRecordset.m_MaxRecords = m_MaxRecords
        newRecordset.m_PageSize = m_PageSize
        newRecordset.m_ActiveCommand = m_ActiveCommand
        newRecordset.m_ActiveConnection = m_ActiveConnection
        newRecordset.m_DataSource = m_DataSource
        newRecordset.m_DataMember = m_DataMember
        newRecordset.m_Source = m_Source
        newRecordset.SourceSql = SourceSql
        ' BOF and EOF are carried over only when both are set, i.e. when there is no current
        ' position to reproduce.
        If Me.BOF AndAlso Me.EOF Then
            newRecordset.m_BOF = Me.BOF
            newRecordset.m_EOF = Me.EOF
        End If
        ' Properties are re-added by name, type, attributes and value rather than sharing the
        ' ADOProperty objects.
        newRecordset.Properties.Clear()
        For Each Prop As ADOProperty In Properties
            newRecordset.Properties.Add(Prop.Name, Prop.Type, Prop.Attributes, Prop.Value)
        Next

        newRecordset.m_DataAdapter = m_DataAdapter
        newRecordset.m_BatchUpdatesSetAllValues = m_BatchUpdatesSetAllValues
        newRecordset.m_CommandBehavior = m_CommandBehavior
        newRecordset.m_IgnoreDataSchema = m_IgnoreDataSchema
        ' Standalone makes IsStandAlone true, so the copy doesn't execute statements against the
        ' back-end store.
        newRecordset.Standalone = True

        newRecordset.SaveCursorType = SaveCursorType
        newRecordset.ColumnAllowDBNull = ColumnAllowDBNull

        newRecordset.SavedDestination = SavedDestination

        Return newRecordset
    End Function

    ''' <summary>
    ''' Returns the cached SchemaTable, building it on first use. Standalone recordsets derive it
    ''' from Fields; others read it from the given reader or from DataReader. On that first build, a
    ''' supplied DataTable gets one column per non-hidden schema row, and table constraints are then
    ''' removed.
    ''' </summary>
    Friend Function GetSchemaTable(Optional ByVal dataTable As DataTable = Nothing, Optional ByVal dataReader As DbDataReader = Nothing) As DataTable

        If SchemaTable IsNot Nothing Then
            Return SchemaTable
        End If

        If IsStandAlone() Then
            Return GetSchemaTableStandalone(dataTable)
        End If

        If dataReader Is Nothing Then
            dataReader = Me.DataReader
        End If
        Try
            SchemaTable = dataReader.GetSchemaTable()
        Catch ex As Exception When IsForwardOnlyReadOnly()
            Throw New Exception("Unable to read field metadata")
        Catch ex As Exception
            Throw New Exception("Metadata aren't available, possibly because the connection is closed. You can force metadata availability by ensuring that IgnoreDataSchema property is False before opening the recordset.")
        End Try

        If dataTable Is Nothing OrElse SchemaTable Is Nothing Then
            Return SchemaTable
        End If

        Dim hasIsHiddenCol As Boolean = SchemaTable.Columns.Contains("IsHidden")
        Dim hasIsReadOnlyCol As Boolean = SchemaTable.Columns.Contains("IsReadOnly")
        Dim hasIsAutoIncCol As Boolean = SchemaTable.Columns.Contains("IsAutoIncrement")
        For Each schemaRow As DataRow In SchemaTable.Rows
            ' A row is skipped only when the schema has an IsHidden column and that row's value is
            ' True; a missing column or a null value counts as visible.
            If Not hasIsHiddenCol OrElse schemaRow.IsNull("IsHidden") OrElse Not CBool(schemaRow("IsHidden")) Then
                Dim colName As String = CStr(schemaRow("ColumnName"))
                ' A duplicate name gets the first free numeric suffix from 1 to 99: if Name and
                ' Name1 exist, the new column is named Name2.
                If (dataTable.Columns.Contains(colName)) Then
                    ' Column name already exists, so rename the column
                    For i As Integer = 1 To 99
                        If Not dataTable.Columns.Contains(colName & i.ToString()) Then
                            colName = colName & i.ToString()
                            Exit For
                        End If
                    Next
                End If
                Dim dtColumn As New DataColumn(colName, CType(schemaRow("DataType"), Type))
                ' A null AllowDBNull is taken as allowing nulls, whereas null IsReadOnly and
                ' IsAutoIncrement values are taken as False.
                dtColumn.AllowDBNull = schemaRow.IsNull("AllowDBNull") OrElse CBool(schemaRow("AllowDBNull"))
                If hasIsReadOnlyCol Then
                    dtColumn.ReadOnly = (Not schemaRow.IsNull("IsReadOnly") AndAlso CBool(schemaRow("IsReadOnly")))
                End If
                If hasIsAutoIncCol Then
                    dtColumn.AutoIncrement = (Not schemaRow.IsNull("IsAutoIncrement") AndAlso CBool(schemaRow("IsAutoIncrement")))
                End If
                dataTable.Columns.Add(dtColumn)
            End If
        Next

        RemoveDataTableConstraints()
        Return SchemaTable
    End Function

    Friend Function GetSchemaRow(ByVal rowIndex As Integer) As DataRow
        ' Schema tables hold one row per column, so rowIndex is a field ordinal in the order
        ' GetSchemaTable produced.
        Return GetSchemaTable().Rows(rowIndex)
    End Function

    Private Function GetSchemaTableStandalone(ByVal dataTable As DataTable) As DataTable

        ' standalone recordsets build their field metadata from the Fields collection

        Dim dt As DataTable = New DataTable()
        ' The column names mirror those of a DbDataReader schema table, so the same names can be
        ' read whichever path built SchemaTable.
        dt.Columns.Add("ColumnName", GetType(String))
        dt.Columns.Add("ColumnOrdinal", GetType(Integer))
        dt.Columns.Add("ColumnSize", GetType(Integer))
        dt.Columns.Add("NumericPrecision", GetType(Short))
        dt.Columns.Add("NumericScale", GetType(Short))
        dt.Columns.Add("DataType", GetType(Type))
        dt.Columns.Add("ProviderType", GetType(Integer))
        dt.Columns.Add("IsLong", GetType(Boolean))
        dt.Columns.Add("AllowDBNull", GetType(Boolean))
        dt.Columns.Add("IsReadOnly", GetType(Boolean))
        dt.Columns.Add("IsRowVersion", GetType(Boolean))
        dt.Columns.Add("IsUnique", GetType(Boolean))
        dt.Columns.Add("IsKey", GetType(Boolean))
        dt.Columns.Add("IsAutoIncrement", GetType(Boolean))
        dt.Columns.Add("BaseTableName", GetType(String))
        dt.Columns.Add("BaseColumnName", GetType(String))
        dt.Columns.Add("BaseSchemaName", GetType(String))
        dt.Columns.Add("BaseCatalogName", GetType(String))
        dt.Columns.Add("SchemaMapping Unsorted Index", GetType(Integer))
        ' One schema row per field, with ColumnOrdinal equal to the field's position;
        ' ProviderType, the Base* columns and the SchemaMapping column are left null.
        For I As Integer = 0 To Fields.Count - 1
            Dim fld As ADOField = Fields(I)
            Dim dr As DataRow = dt.NewRow
            dr("ColumnName") = fld.Name
            dr("ColumnOrdinal") = I
            dr("ColumnSize") = fld.DefinedSize
            dr("NumericPrecision") = fld.Precision
            dr("NumericScale") = fld.NumericScale
            dr("DataType") = ADOHelpers.NetTypeFromAdoFieldType(fld.m_Type)
            dr("IsLong") = (fld.Attributes And ADOFieldAttributeEnum.adFldLong) <> 0
            ' Nullability, row-version and key flags are each tested as a bit of the field's
            ' Attributes.
            dr("AllowDBNull") = (fld.Attributes And ADOFieldAttributeEnum.adFldIsNullable) <> 0
            dr("IsReadOnly") = fld.IsReadOnly
            dr("IsRowVersion") = (fld.Attributes And ADOFieldAttributeEnum.adFldRowVersion) <> 0
            dr("IsUnique") = (fld.Attributes And ADOFieldAttributeEnum.adFldKeyColumn) <> 0
            dr("IsKey") = (fld.Attributes And ADOFieldAttributeEnum.adFldKeyColumn) <> 0
            dr("IsAutoIncrement") = fld.Attributes And ADOFieldAttributeEnum.adFldRowID
            dt.Rows.Add(dr)
        Next

        ' Cached like the reader-based schema, so later calls return it at the first check in
        ' GetSchemaTable without rebuilding from Fields.
        SchemaTable = dt
        Return SchemaTable
    End Function

    ''' <summary>
    ''' The getter returns False whatever value was stored, so checks of HasBoundControls, such as
    ''' the one in sp_cursor, see False.
    ''' </summary>
    Public Property HasBoundControls() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            m_HasBoundControls = value
        End Set
    End Property

    ''' <summary>
    ''' Conditional means calls to this method are compiled only when the UseVariables symbol is
    ''' defined. It caches the same open and updatable tests that IsOpen and CheckIsUpdatable
    ''' compute on demand.
    ''' </summary>
    <Conditional("UseVariables")> Private Sub SetIsOpen()
        RecordsetIsOpen = DataReader IsNot Nothing OrElse DataTable IsNot Nothing OrElse CursorHandle <> 0
        RecordsetIsUpdateable = IsOpen() AndAlso (Standalone OrElse LockType <> ADOLockTypeEnum.adLockReadOnly)
    End Sub

    <Conditional("UseVariables")> Private Sub SetRecordExists()
        CurrentRecordExists = RecordsetIsOpen AndAlso Not BOF AndAlso Not EOF
    End Sub

    ''' <summary>
    ''' Indicates that statements should not be executed against the back-end store
    ''' </summary>
    Friend Function IsStandAlone() As Boolean
        ' A closed recordset also counts as standalone, so nothing is sent to the store through
        ' it.
        Return Standalone OrElse Not IsOpen()
    End Function

    ''' <summary>
    ''' Indicates whether the recordset holds a data reader, a DataTable or a server cursor
    ''' </summary>
    Friend Function IsOpen() As Boolean
        Return DataReader IsNot Nothing OrElse DataTable IsNot Nothing OrElse CursorHandle <> 0
    End Function

    Friend Sub CheckIsClosed()
        If IsOpen() Then
            ADOException.ObjectIsOpen()
        End If
    End Sub

    Friend Sub CheckIsOpen()
        If Not IsOpen() Then
            ADOException.ObjectIsClosed()
        End If
    End Sub

    ''' <summary>
    ''' Only the presence of ActiveConnection is tested; a missing one is reported as a
    ''' closed-object error.
    ''' </summary>
    Friend Sub CheckIsConnected()
        If ActiveConnection Is Nothing Then
            ADOException.ObjectIsClosed()
        End If
    End Sub

    ''' <summary>
    ''' Standalone recordsets are updatable whatever their LockType; all others need a lock type
    ''' other than read-only.
    ''' </summary>
    Friend Sub CheckIsUpdatable()
        CheckIsOpen()
        If Not Standalone AndAlso LockType = ADOLockTypeEnum.adLockReadOnly Then
            ADOException.UpdateNotSupported()
        End If
    End Sub

    ''' <summary>
    ''' Only BOF and EOF are tested; being at either means there is no current record.
    ''' </summary>
    Friend Sub CheckRecordExists(Optional ByVal checkIsNotDeleted As Boolean = False)
        If (BOF OrElse EOF) Then
            ADOException.NoCurrentRecord()
        End If
    End Sub

    ''' <summary>
    ''' Performs the reader's first Read at most once, when nothing has been read yet.
    ''' ReadRecordsCount is set before Read, so a second call won't read again.
    ''' </summary>
    Private Sub CheckPendingRead()
        If ReadRecordsCount = 0 Then
            ReadRecordsCount = 1
            DataReader.Read()
        End If
    End Sub

    ''' <summary>
    ''' Runs the current-record check first, so callers get NoCurrentRecord before
    ''' CurrentRowIsDeleted; deletion is judged from EditMode.
    ''' </summary>
    Friend Sub CheckRecordIsNotDeleted()
        CheckRecordExists()
        If EditMode = ADOEditModeEnum.adEditDelete Then
            ADOException.CurrentRowIsDeleted()
        End If
    End Sub

    Friend Sub CheckRecordIsUpdatable()
        CheckRecordIsNotDeleted()
        ' Same rule as CheckIsUpdatable, written as a negation: it fails only when the recordset
        ' is not standalone and the lock type is read-only.
        If Not (Standalone OrElse LockType <> ADOLockTypeEnum.adLockReadOnly) Then
            ADOException.UpdateNotSupported()
        End If
    End Sub

    Friend Sub CheckIsBookmarkable()
        CheckIsOpen()
        ' Bookmarks need rows held in a DataTable and a cursor type that IsDynamicCursor doesn't
        ' classify as dynamic.
        If IsForwardOnlyReadOnly() OrElse IsDynamicCursor() Then
            ADOException.BookmarksNotSupported()
        End If
    End Sub

    Friend Sub CheckMemberIsAvailable()
        ' While OpenThread is set, every member guarded by this raises MemberNotYetAvailable.
        If OpenThread IsNot Nothing Then
            ADOException.MemberNotYetAvailable()
        End If
    End Sub

    Friend Function IsForwardOnlyReadOnly() As Boolean
        ' Judged only by the absence of a DataTable, so a closed recordset also answers True.
        Return (DataTable Is Nothing)
    End Function

    Friend Function IsServerCursor() As Boolean
        ' Server and client cursors both keep a DataTable; a non-zero CursorHandle marks the
        ' server kind, and IsClientCursor tests the opposite.
        Return DataTable IsNot Nothing AndAlso CursorHandle <> 0
    End Function

    Friend Function IsForwardOnlyCursor() As Boolean
        Return IsServerCursor() AndAlso CursorType = ADOCursorTypeEnum.adOpenForwardOnly
    End Function

    Friend Function IsStaticCursor() As Boolean
        ' Static counts only with a server cursor location, whereas the keyset and dynamic tests
        ' ignore the location.
        Return CursorType = ADOCursorTypeEnum.adOpenStatic AndAlso CursorLocation = ADOCursorLocationEnum.adUseServer
    End Function

    Friend Function IsKeysetCursor() As Boolean
        Return CursorType = ADOCursorTypeEnum.adOpenKeyset
    End Function

    Friend Function IsKeysetOrStaticCursor() As Boolean
        Return IsKeysetCursor() OrElse IsStaticCursor()
    End Function

    Friend Function IsDynamicCursor() As Boolean
        ' AndAlso binds tighter than OrElse: dynamic means adOpenDynamic, or an unset CursorType
        ' of 0 with any lock other than read-only.
        Return CursorType = ADOCursorTypeEnum.adOpenDynamic OrElse
               CursorType = 0 AndAlso LockType <> ADOLockTypeEnum.adLockReadOnly
    End Function

    Friend Function IsClientCursor() As Boolean
        Return DataTable IsNot Nothing AndAlso CursorHandle = 0
    End Function

    Friend Function IsFilterActive() As Boolean
        ' Nothing and numeric 0 both mean no filter: "0" gives False, while "Name='x'" isn't
        ' numeric and gives True.
        Return Filter IsNot Nothing AndAlso (Not IsNumeric(Filter) OrElse CInt(Filter) <> 0)
    End Function

    Private Function DataRowIsEmpty(ByVal row As DataRow, Optional ByVal cmd As DbCommand = Nothing) As Boolean
        ' if a DBCommand is supplied, then we search for a nonempty parameter and recognise the "INSERT INTO DEFAULT VALUES" command
        ' If it is not supplied, then we search for a nonempty column
        If row Is Nothing Then
            Return False
        End If
        ' With a command, only the parameters' source columns are checked, so columns the command
        ' doesn't write are ignored. A parameterless DEFAULT VALUES insert counts as empty.
        If cmd IsNot Nothing Then
            If cmd.Parameters.Count = 0 AndAlso cmd.CommandText.EndsWith("DEFAULT VALUES") Then
                Return True
            End If
            For Each param As DbParameter In cmd.Parameters
                Dim columnValue As Object = row.Item(param.SourceColumn)
                If Not ValueIsEmpty(columnValue) Then
                    Return False
                End If
            Next
        Else
            For Each column As DataColumn In row.Table.Columns
                Dim columnValue As Object = row.Item(column)
                If Not ValueIsEmpty(columnValue) Then
                    Return False
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Nothing, DBNull, zero numbers, blank or whitespace-only strings, False, the default DateTime
    ''' and Guid.Empty count as empty; for example "  " trims to length 0.
    ''' </summary>
    Private Function ValueIsEmpty(ByVal value As Object) As Boolean
        If value Is Nothing OrElse TypeOf value Is DBNull Then
            Return True
        ElseIf TypeOf value Is String Then
            Return value.ToString.Trim.Length = 0
        ElseIf TypeOf value Is Integer OrElse TypeOf value Is Long OrElse TypeOf value Is Int16 OrElse TypeOf value Is Byte Then
            Return CLng(value) = 0
        ElseIf TypeOf value Is Single OrElse TypeOf value Is Double Then
            Return CDbl(value) = 0
        ElseIf TypeOf value Is Decimal Then
            Return CDec(value) = 0
        ElseIf TypeOf value Is Boolean Then
            Return value.Equals(False)
        ElseIf TypeOf value Is DateTime Then
            Return value.Equals(New DateTime)
        ElseIf TypeOf value Is Guid Then
            Return value.Equals(Guid.Empty)
        Else
            ' Types not listed, such as Byte() or Char, count as non-empty after the warning is
            ' passed to DebugHelpers.ConditionalBreak.
            DebugHelpers.ConditionalBreak(1, "WARNING: missing test in ValueIsEmpty")
            Return False
        End If
    End Function


    ''' <summary>
    ''' The function name serves as the return variable. The DbCommand takes the ADO command's text
    ''' only when its own text is empty, so existing text is kept.
    ''' </summary>
    Friend Function GetActiveCommand() As DbCommand
        GetActiveCommand = ActiveCommand.Command
        If String.IsNullOrEmpty(GetActiveCommand.CommandText) Then
            GetActiveCommand.CommandText = ActiveCommand.CommandText
        End If
    End Function

    ''' <summary>
    ''' Runs SQL on a command from the active connection's CreateEnrollCommand. With wantResultset
    ''' the whole result is loaded into a new DataTable; otherwise the statement runs for its
    ''' effects and Nothing is returned.
    ''' </summary>
    Friend Function ExecuteTextCommand(ByVal sql As String, Optional ByVal wantResultset As Boolean = False) As DataTable
        Using cmd As DbCommand = ActiveCommand.ADOConnection.CreateEnrollCommand(sql, CommandType.Text)
            If Not wantResultset Then
                cmd.ExecuteNonQuery()
                Return Nothing
            Else
                Dim rdr As DbDataReader = cmd.ExecuteReader()
                Dim resultTable As New DataTable
                resultTable.Load(rdr)
                Return resultTable
            End If
        End Using
    End Function

    ' ====================================================================================
    ' Helper routines for server cursors defined with Transact-SQL
    ' ====================================================================================

    Private Function CreateDBCommand(procedureName As String) As DbCommand
        Dim conn As ADOConnection = ActiveCommand.ADOConnection
        Dim dbConn As DbConnection = conn.Connection
        Dim cmd As DbCommand = conn.CreateEnrollCommand(procedureName, CommandType.StoredProcedure)
        ' The return-value parameter is added first, at index 0, so procedure parameters added
        ' later start at index 1. sp_cursoropen and sp_cursorfetch rely on this when reading
        ' outputs by position.
        CreateDbParameter(cmd, "@RETURN_VALUE", DbType.Int32, 4, ParameterDirection.ReturnValue)
        Return cmd
    End Function

    Private Function CreateDbParameter(cmd As DbCommand, name As String, type As DbType, Optional size As Integer = -1, Optional direction As ParameterDirection = ParameterDirection.Input, Optional value As Object = Nothing) As DbParameter
        ' Int32 always gets size 4. A string with no positive size takes its value's length, e.g.
        ' "SELECT 1" gives 8. Other sizes are applied only when above 0.
        If type = DbType.Int32 Then
            size = 4
        ElseIf type = DbType.String AndAlso size <= 0 AndAlso value IsNot Nothing Then
            size = value.ToString.Length
        End If
        Dim param As DbParameter = cmd.CreateParameter()
        param.ParameterName = name
        param.DbType = type
        param.Direction = direction
        If size > 0 Then
            param.Size = size
        End If
        ' Output parameters are created without a value.
        If value IsNot Nothing Then
            param.Value = value
        End If
        cmd.Parameters.Add(param)
        Return param
    End Function

    ''' <summary>
    ''' Perform the sp_cursoropen procedure
    ''' </summary>
    ''' <param name="sql">the SELECT statement for the recordset</param>
    ''' <param name="cursorHandle">the handle of the opened cursor</param>
    ''' <param name="scrollOpt">the scrollOpt reqested and RETURNEd</param>
    ''' <param name="concurrencyOpt">the concurrencyOpt reqested and RETURNEd</param>
    ''' <param name="recordCount">the numbers of rows in the result set</param>
    Private Sub sp_cursoropen(ByVal sql As String, ByRef cursorHandle As Integer, ByRef scrollOpt As Integer, ByRef concurrencyOpt As Integer, ByRef recordCount As Integer)
        ' @p1 to @p5 sit at indexes 1 to 5 after the return value. scrollOpt and concurrencyOpt
        ' are sent in and overwritten with what the server returns.
        Using cmd As DbCommand = CreateDBCommand("sp_cursoropen")
            CreateDbParameter(cmd, "@p1", DbType.Int32, , ParameterDirection.Output)
            CreateDbParameter(cmd, "@p2", DbType.String, , ParameterDirection.Input, sql)
            CreateDbParameter(cmd, "@p3", DbType.Int32, , ParameterDirection.InputOutput, scrollOpt)
            CreateDbParameter(cmd, "@p4", DbType.Int32, , ParameterDirection.InputOutput, concurrencyOpt)
            CreateDbParameter(cmd, "@p5", DbType.Int32, , ParameterDirection.Output)
            cmd.ExecuteNonQuery()
            cursorHandle = CInt(cmd.Parameters(1).Value)
            scrollOpt = CInt(cmd.Parameters(3).Value)
            concurrencyOpt = CInt(cmd.Parameters(4).Value)
            recordCount = CInt(cmd.Parameters(5).Value)
            ' CursorRowCount is kept in step with the row count returned for the opened cursor.
            CursorRowCount = recordCount
        End Using
    End Sub

    Private Sub sp_cursorclose(ByVal cursorHandle As Integer)
        Dim cmd As DbCommand = CreateDBCommand("sp_cursorclose")
        CreateDbParameter(cmd, "@p1", DbType.Int32, , ParameterDirection.Input, cursorHandle)
        ' An error from the close is swallowed so it doesn't propagate; the command is disposed
        ' afterwards either way.
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            '  do nothing
        End Try
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Fetches rows from a server cursor opened with sp_cursoropen
    ''' </summary>
    ''' <param name="cursorHandle">the cursor handle</param>
    ''' <returns>a DataTable with the fetched rows, or Nothing when fetchType is 256</returns>
    Private Function sp_cursorfetch(ByVal cursorHandle As Integer, ByVal fetchType As Integer, Optional ByRef rowNumber As Integer = 1, Optional ByRef numRows As Integer = 1) As DataTable
        Using cmd As DbCommand = CreateDBCommand("sp_cursorfetch")
            CreateDbParameter(cmd, "@p1", DbType.Int32, , ParameterDirection.Input, cursorHandle)
            CreateDbParameter(cmd, "@p2", DbType.Int32, , ParameterDirection.Input, fetchType)
            ' fetchType 256 takes the second branch: no rows are read, and @p3 and @p4 are passed
            ' as InputOutput and read back into rowNumber and numRows.
            If fetchType <> 256 Then
                CreateDbParameter(cmd, "@p3", DbType.Int32, , ParameterDirection.Input, rowNumber)
                CreateDbParameter(cmd, "@p4", DbType.Int32, , ParameterDirection.Input, numRows)
                ' KeyInfo asks the provider for key metadata. When no schema is cached yet, this
                ' reader supplies it.
                Dim rdr As DbDataReader = cmd.ExecuteReader(System.Data.CommandBehavior.KeyInfo)
                If SchemaTable Is Nothing Then
                    GetSchemaTable(Nothing, rdr)
                End If
                Dim dt As New DataTable
                ' Load consumes the reader into a new table holding only the fetched rows.
                dt.Load(rdr)
                Return dt
            Else
                CreateDbParameter(cmd, "@p3", DbType.Int32, , ParameterDirection.InputOutput)
                CreateDbParameter(cmd, "@p4", DbType.Int32, , ParameterDirection.InputOutput)
                cmd.ExecuteNonQuery()
                rowNumber = CInt(cmd.Parameters(3).Value)
                numRows = CInt(cmd.Parameters(4).Value)
                Return Nothing
            End If
        End Using
    End Function

    Private Sub sp_cursor(ByVal cursorHandle As Integer, ByVal operationType As Integer, ByVal rowNumber As Integer)
        ' The operation code and row number are formatted straight into the SQL text, with an
        ' empty N'' as the last argument.
        Dim sql As String = String.Format("EXEC sp_cursor {0},{1},{2},N''", cursorHandle, operationType, rowNumber)
        ExecuteTextCommand(sql, False)
    End Sub

    ''' <summary>
    ''' Writes a pending row change back to the server cursor as a single EXEC sp_cursor text
    ''' statement, then accepts the row's changes. Nothing and deleted rows are ignored, and an
    ''' unchanged row sends nothing.
    ''' </summary>
    Private Sub sp_cursor(ByVal cursorHandle As Integer, ByVal dr As DataRow)
        If dr Is Nothing OrElse dr.RowState = DataRowState.Deleted Then
            Exit Sub
        End If
        Dim rowState As DataRowState = dr.RowState
        If rowState = DataRowState.Unchanged AndAlso HasBoundControls Then
            ' the datarow can indeed differ from the one bound to controls
            For I As Integer = 0 To Fields.Count - 1
                If Not Equals(dr(I), dr(I, DataRowVersion.Original)) Then
                    rowState = DataRowState.Modified
                    Exit For
                End If
            Next
        End If
        If rowState = DataRowState.Unchanged Then
            Exit Sub
        End If

        Dim sql As StringBuilder = New StringBuilder
        ' Modified and added rows use different operation codes and row numbers; the column
        ' assignments appended below take the same form for both.
        If rowState = DataRowState.Modified Then
            sql.AppendFormat("EXEC sp_cursor {0},33,1,N''", Me.CursorHandle)
        ElseIf rowState = DataRowState.Added Then
            sql.AppendFormat("EXEC sp_cursor {0},4,0,N''", Me.CursorHandle)
            ' For an added row the counts grow by one and CursorRow moves to the last row: with
            ' CursorRowCount 10, both become 11.
            If RecordCount >= 0 Then
                m_RecordCount += 1
                CursorRowCount += 1
                CursorRow = CursorRowCount  ' sets the pointer to the new row inserted
            End If
        End If
        Dim count As Integer = 0
        For Each column As DataColumn In dr.Table.Columns
            ' Auto-increment columns are never included in the statement.
            If Not column.AutoIncrement Then
                Dim value As Object = dr(column)
                ' For a modified row, only columns whose current value differs from the original
                ' are sent, including changes to NULL.
                If rowState = DataRowState.Modified Then
                    If Not Equals(value, dr(column, DataRowVersion.Original)) Then
                        GoTo UpdateColumn
                    End If
                    Continue For
                End If
                ' For an added row only non-null values are sent; a DBNull value is skipped
                ' whatever the field reports about nullability, timestamps or defaults.
                If rowState = DataRowState.Added Then
                    If Not TypeOf value Is DBNull Then
                        GoTo UpdateColumn
                    End If
                    With Fields(column.ColumnName)
                        If .IsNullable() OrElse .IsTimeStamp() OrElse Not .HasDefaultValue Then
                            Continue For
                        End If
                    End With
                    Continue For
                Else
                    ' In any other row state, non-null values are sent.
                    If TypeOf value Is DBNull Then
                        Continue For
                    End If
                End If
UpdateColumn:
                ' Each value becomes a SQL literal. Strings are wrapped as N'...' with quotes
                ' doubled, so it's becomes N'it''s'; types not listed below use ToString.
                Dim param As String = value.ToString
                If TypeOf value Is DBNull Then
                    param = "NULL"
                ElseIf TypeOf value Is String Then
                    param = String.Format("N'{0}'", param.Replace("'", "''"))
                ElseIf TypeOf value Is DateTime Then
                    Dim dt As Date = CDate(value)
                    ' Date parts are not zero-padded, and fractional seconds are sent as
                    ' milliseconds.
                    param = String.Format("'{0}-{1}-{2} {3}:{4}:{5}.{6:000}'", dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, dt.Second, dt.Millisecond)
                ElseIf TypeOf value Is Boolean Then
                    ' Booleans are written as 1 or 0.
                    param = IIf(value.Equals(True), 1, 0).ToString
                ElseIf TypeOf value Is Single OrElse TypeOf value Is Double OrElse TypeOf value Is Decimal Then
                    ' Str always uses a period as the decimal separator and gives positive numbers
                    ' a leading space, which Trim removes: 2.5 gives "2.5".
                    param = vb.Str(value).Trim
                ElseIf TypeOf value Is Guid Then
                    param = String.Format("'{0}'", value)
                ElseIf TypeOf value Is Byte() Then
                    Dim buf() As Byte = CType(value, Byte())
                    Dim sb As StringBuilder = New StringBuilder
                    sb.Append("0x")
                    ' Each byte becomes two uppercase hex digits after 0x: the bytes 1 and 255
                    ' give 0x01FF.
                    For i As Integer = 0 To buf.Length - 1
                        sb.AppendFormat("{0:X2}", buf(i))
                    Next
                    param = sb.ToString
                End If
                ' Each assignment is appended as ", @ColumnName=literal" after the cursor
                ' arguments, and count records how many were added.
                sql.AppendFormat(", @{0}={1}", column.ColumnName, param)
                count += 1
            End If
        Next

        ' With no columns to send nothing is executed, but the row's changes are still accepted
        ' below.
        If count > 0 Then
            ExecuteTextCommand(sql.ToString(), False)
        End If
        ' the current values become the original values
        dr.AcceptChanges()
    End Sub

End Class
