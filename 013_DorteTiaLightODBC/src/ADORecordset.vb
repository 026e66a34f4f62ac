' Partial ADO-style Recordset built on ADO.NET. CreateNetObject opens a command's results in one
' of three ways: as a live forward-only data reader, as a client-side DataTable (filled from a
' reader, or from a data adapter for Oracle connections), or as a SQL Server cursor opened through
' sp_cursoropen. It chooses the path from the cursor location, cursor type, lock type and the
' number of statements in the command text, and then fires the move events. SetRowIndex handles
' client navigation: it updates m_RowIndex and BOF/EOF and clears the per-row caches, which the
' field accessors rebuild lazily. Field writes raise the ADO change events around each assignment
' and apply the non-null rules saved when load-time constraints are removed. Long text and binary
' values can be read in chunks, with a per-field offset that is kept until the next move.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports DorteTia.VB6Library

<Serializable()>
<ProgId("ADOLibrary.Recordset")>
<VB6Object("ADODB.Recordset")>
<DefaultProperty("_FieldValue")>
Partial Public Class ADORecordset
   Inherits ADOElementBase

   Friend BaseCatalogName As String
   <NonSerialized()> Private CursorRow As Integer
   <NonSerialized()> Friend Standalone As Boolean
   Private SourceSql As String
   Friend ResyncTable As DataTable
   Private IsCustomDisconnectedRecordset As Boolean
   Private RowIndexBeforeAddNew As Integer
   ''' <summary>
   ''' Working DataSet, created on first use by CommonDataSet. Client loads park their tables in it
   ''' while constraint enforcement is switched off.
   ''' </summary>
   <ThreadStatic()> Private m_CommonDataSet As DataSet
   <NonSerialized()> Private m_DataReader As DbDataReader
   <NonSerialized()> Private m_DataAdapter As DbDataAdapter
   Private m_DataTable As DataTable
   <NonSerialized()> Private m_DataView As DataView
   <NonSerialized()> Private m_CursorHandle As Integer
   ''' <summary>
   ''' Index of the statement, among those split from the command text, that CreateNetObject runs
   ''' through a data reader.
   ''' </summary>
   <NonSerialized()> Private SqlCommandIndex As Integer
   ''' <summary>
   ''' Zero-based position in DataView. SetRowIndex sets BOF for negative values and EOF for values
   ''' at or past RecordCount.
   ''' </summary>
   <NonSerialized()> Friend m_RowIndex As Integer
   <NonSerialized()> Friend IgnoreMoveEvents As Boolean
   <NonSerialized()> Private m_CurrentDataViewRow As DataRowView
   <NonSerialized()> Private m_CurrentResyncTableRow As DataRow
   Private m_AllowImplicitUpdateBatch As Boolean = ADOConfig.AllowImplicitUpdateBatch
   ''' <summary>
   ''' Each column's original AllowDBNull, saved by RemoveDataTableConstraints before nulls are
   ''' allowed in every column. It stays Nothing until that first capture.
   ''' </summary>
   Private ColumnAllowDBNull() As Boolean
   ''' <summary>
   ''' Per-field read offset for chunked long-field reads. -1 marks a field that has been read to
   ''' its end. SetRowIndex resets the array to Nothing on every move.
   ''' </summary>
   <NonSerialized()> Private BufferPositions() As Integer
   <NonSerialized()> Private m_CommandBehavior As CommandBehavior = System.Data.CommandBehavior.Default
   Private m_IgnoreDataSchema As Boolean = ADOConfig.IgnoreDataSchema
   Private m_BatchUpdatesSetAllValues As Boolean = ADOConfig.BatchUpdatesSetAllValues
   Private m_EnforceConstraintsOnLoad As Boolean = ADOConfig.EnforceConstraintsOnLoad
   Friend SchemaTable As DataTable
   Private m_HasBoundControls As Object
   <NonSerialized()> Private RecordsetIsOpen As Boolean
   <NonSerialized()> Private RecordsetIsUpdateable As Boolean
   <NonSerialized()> Private CurrentRecordExists As Boolean
   Friend m_Fields As ADOFields
   Private m_CursorLocation As ADOCursorLocationEnum = ADOCursorLocationEnum.adUseClient
   Private CursorLocationHasBeenAssigned As Boolean
   Private m_CursorType As ADOCursorTypeEnum = ADOCursorTypeEnum.adOpenForwardOnly
   Private SaveCursorType As ADOCursorTypeEnum
   Private m_LockType As ADOLockTypeEnum = ADOLockTypeEnum.adLockReadOnly
   <NonSerialized()> Private m_ActiveConnection As ADOConnection = Nothing
   <NonSerialized()> Private ActiveConnectionSetToNothing As Boolean
   <NonSerialized()> Private m_ActiveCommand As ADOCommand
   <NonSerialized()> Private ActiveCommandIsTemporary As Boolean
   Private m_Source As Object
   Private m_MaxRecords As Integer = 0
   Private m_Filter As Object = ADOFilterGroupEnum.adFilterNone
   Private m_Sort As String = ""
   Private m_PageSize As Integer = 10
   Private m_CacheSize As Integer = 1
   <NonSerialized()> Private m_DataMember As String = ""
   <NonSerialized()> Private m_DataSource As Object
   Private Const DeltaBookmark As Integer = 10
   <NonSerialized()> Private m_BOF As Boolean
   <NonSerialized()> Private m_EOF As Boolean
   ''' <summary>
   ''' Filled by sp_cursoropen when a server cursor is opened; -1 until then.
   ''' </summary>
   <NonSerialized()> Private m_RecordCount As Integer = -1
   <NonSerialized()> Private CursorRowCount As Integer = -1
   ''' <summary>
   ''' Set when a field assignment starts on the current row and cleared by SetRowIndex. RowIndex
   ''' uses it to find a row again after the view has reordered it.
   ''' </summary>
   <NonSerialized()> Private EditInProgress As Boolean
   Friend OpenThread As Thread
   Private AtFirstRecord As Boolean
   Private ReadRecordsCount As Integer
   Private SavedDestination As Object
   <NonSerialized()> Private UpdCriteria As ADOADCPROP_UPDATECRITERIA_ENUM
   <NonSerialized()> Private UpdResync As ADOADCPROP_UPDATERESYNC_ENUM
   <NonSerialized()> Private AutoIncrementFieldName As String
   <NonSerialized()> Private CanDeleteFromThisTable As Boolean
   <NonSerialized()> Private AutoIncreResyncCommand As DbCommand
   <NonSerialized()> Private UpdatedFieldIndex As Integer
   <NonSerialized()> Private AffectRecords As Integer = -1
   Private m_DisposeRecordsetOnClose As Boolean = ADOConfig.DisposeRecordsetOnClose
   <NonSerialized()> Private SaveSplitMultiTableSelect() As String
   <NonSerialized()> Private SaveTableNames() As String
   <NonSerialized()> Private SaveAutoIncrFieldNames() As String
   <NonSerialized()> Private SaveCommandText As String = ""

   Public Event FetchComplete As ADOFetchCompleteEventHandler
   Public Event EndOfRecordset As ADOEndOfRecordsetEventHandler
   Public Event WillMove As ADOWillChangeRecordsetEventHandler
   Public Event MoveComplete As ADORecordsetMoveChangeCompleteEventHandler
   Public Event WillChangeField As ADOWillChangeFieldEventHandler
   Public Event FieldChangeComplete As ADOFieldChangeCompleteEventHandler
   Public Event WillChangeRecord As ADOWillChangeRecordEventHandler
   Public Event RecordChangeComplete As ADORecordChangeCompleteEventHandler
   Public Event RecordsetChangeComplete As ADORecordsetMoveChangeCompleteEventHandler
   Public Event WillChangeRecordset As ADOWillChangeRecordsetEventHandler

   Private Shared RowIdFieldInfo As FieldInfo = GetType(DataRow).GetField("_rowID", BindingFlags.Instance Or BindingFlags.NonPublic)

   ''' <summary>
   ''' Lazily creates the working DataSet, so callers never see Nothing.
   ''' </summary>
   Private ReadOnly Property CommonDataSet As DataSet
      Get
         If m_CommonDataSet Is Nothing Then m_CommonDataSet = New DataSet
         Return m_CommonDataSet
      End Get
   End Property

   Public ReadOnly Property DataReader As DbDataReader
      Get
         Return m_DataReader
      End Get
   End Property

   Public ReadOnly Property OdbcDataReader As OdbcDataReader
      Get
         Return TryCast(DataReader, OdbcDataReader)
      End Get
   End Property

   Public ReadOnly Property DataAdapter As DbDataAdapter
      Get
         Return m_DataAdapter
      End Get
   End Property

   Public ReadOnly Property OdbcDataAdapter As OdbcDataAdapter
      Get
         Return TryCast(DataAdapter, OdbcDataAdapter)
      End Get
   End Property

   Public Property DataTable As DataTable
      Get
         Return m_DataTable
      End Get
      Friend Set(ByVal value As DataTable)
         m_DataTable = value
      End Set
   End Property

   Public ReadOnly Property DataView As DataView
      Get
         ' Falls back to the table's DefaultView on first use, so DataTable must already be set at
         ' that point.
         If m_DataView Is Nothing Then m_DataView = DataTable.DefaultView
         Return m_DataView
      End Get
   End Property

   Public ReadOnly Property CursorHandle As Integer
      Get
         Return m_CursorHandle
      End Get
   End Property

   Public ReadOnly Property CurrentCursorRow As DataRow
      Get
         If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
            Return DataTable.Rows(0)
         Else
            Return Nothing
         End If
      End Get
   End Property

   Public Sub New()
      Me.New(ADOConfig.LibraryKind, Nothing)
   End Sub

   Public Sub New(ByVal connectionString As String)
      Me.New(ADOConfig.LibraryKind, connectionString)
   End Sub

   ''' <summary>
   ''' SetLibraryKind runs before LibraryKind is assigned. After that, ODBCForceCursorClient can
   ''' force the cursor location back to client.
   ''' </summary>
   Public Sub New(ByVal libraryKind As ADOLibraryKind, Optional ByVal connectionString As String = Nothing)
      SetLibraryKind(libraryKind, connectionString)
      Me.LibraryKind = libraryKind
      If ADOConfig.ODBCForceCursorClient Then
         m_CursorLocation = ADOCursorLocationEnum.adUseClient
      End If
   End Sub

   ''' <summary>
   ''' Example: a one-statement query opened with adUseServer, adOpenKeyset and adLockOptimistic
   ''' goes to CreateFromServerCursor. The same settings on a two-statement batch are first
   ''' downgraded to forward-only, read-only, so the batch is read through a data reader instead.
   ''' </summary>
   Protected Overrides Sub CreateNetObject(ByVal libraryKind As ADOLibraryKind)
      Dim commandText As String = ActiveCommand.CommandText
      Dim sqlCommands() As String = ADOHelpers.SplitSqlStatements(commandText)
      ' Multi-statement batches can only be read forward-only and read-only on the server, so the
      ' cursor and lock types are downgraded before the path is chosen.
      If sqlCommands.Length > 1 AndAlso CursorLocation = ADOCursorLocationEnum.adUseServer Then
         If CursorType <> ADOCursorTypeEnum.adOpenForwardOnly OrElse LockType <> ADOLockTypeEnum.adLockReadOnly Then
            CursorType = ADOCursorTypeEnum.adOpenForwardOnly
            LockType = ADOLockTypeEnum.adLockReadOnly
         End If
      End If

      If CursorLocation = ADOCursorLocationEnum.adUseServer AndAlso (CursorType <> ADOCursorTypeEnum.adOpenForwardOnly OrElse LockType <> ADOLockTypeEnum.adLockReadOnly) Then
         If sqlCommands.Length > 1 Then
            ADOException.ProviderNotCapableOfPerformingRequestedOperation()
         End If
         CreateFromServerCursor()
      ElseIf CursorLocation = ADOCursorLocationEnum.adUseClient AndAlso ActiveCommand.ADOConnection.IsOracleConnection() Then
         CreateFromDataAdapter()
      Else
         ' Only the statement at SqlCommandIndex runs, with the MaxRecords limit applied. The full
         ' text is restored right after the reader is created, so the command still holds the
         ' whole batch.
         ActiveCommand.CommandText = ApplyMaxRecords(sqlCommands(SqlCommandIndex))
         Dim behavior As CommandBehavior = System.Data.CommandBehavior.Default
         ' The configured CommandBehavior applies only to server-location readers; client loads
         ' always use Default.
         If CursorLocation = ADOCursorLocationEnum.adUseServer Then
            behavior = CommandBehavior
         End If
         Dim reader As DbDataReader = ActiveCommand.CreateDataReader(behavior)
         ActiveCommand.CommandText = commandText
         CreateFromDataReader(libraryKind, reader, 0)
      End If

      Try
         ' WillMove is raised with adStatusCantDeny so handlers cannot cancel the initial
         ' positioning. The status is then reset to OK for MoveComplete.
         Dim status As ADOEventStatusEnum = ADOEventStatusEnum.adStatusCantDeny
         OnWillMove(ADOEventReasonEnum.adRsnMove, status, Me)
         status = ADOEventStatusEnum.adStatusOK
         OnMoveComplete(ADOEventReasonEnum.adRsnMove, Nothing, status, Me)
      Catch ex As Exception
         ' errors raised by event handlers are ignored
      End Try
   End Sub

   ''' <summary>
   ''' At the server location the reader stays open as the live row source, and BOF/EOF come from
   ''' HasRows. At the client location every row is copied into a new DataTable, and a data adapter
   ''' is kept alongside it.
   ''' </summary>
   Friend Sub CreateFromDataReader(ByVal libraryKind As ADOLibraryKind, ByVal reader As DbDataReader, Optional ByVal commandIndex As Integer = 0)
      m_DataReader = reader
      BaseCatalogName = ActiveCommand.ADOConnection.DefaultDatabase
      If CursorLocation = ADOCursorLocationEnum.adUseServer Then
         m_EOF = Not reader.HasRows
         m_BOF = m_EOF
         AtFirstRecord = True
         ReadRecordsCount = 0
      Else
         m_DataTable = New DataTable()
         ' With enforcement off, the table sits in CommonDataSet during Load so its constraints
         ' are not checked. It is removed again afterwards, so the DataSet does not keep owning
         ' it.
         If Not EnforceConstraintsOnLoad Then
            CommonDataSet.EnforceConstraints = False
            CommonDataSet.Tables.Clear()
            CommonDataSet.Tables.Add(m_DataTable)
         End If
         If Not IgnoreDataSchema Then
            GetSchemaTable(m_DataTable, Nothing)
         End If
         m_DataTable.Load(reader, LoadOption.OverwriteChanges)
         ApplySortAndFilter(Sort, Filter, False)
         RemoveDataTableConstraints()
         If Not EnforceConstraintsOnLoad Then
            CommonDataSet.Tables.Remove(m_DataTable)
         End If
         m_DataAdapter = ADOHelpers.CreateDataAdapter(ActiveCommand)
         ' Set to -1 first so SetRowIndex skips the implicit batch update, which only runs when
         ' leaving a valid row.
         m_RowIndex = -1
         SetRowIndex(0)
         If m_ActiveCommand IsNot Nothing AndAlso m_ActiveCommand.CommandType = ADOCommandTypeEnum.adCmdStoredProc Then
            ' Loads each further result set of a stored procedure into its own table in
            ' CommonDataSet. DataTable.Load advances the reader to the next result and closes it
            ' after the last one, which ends the loop.
            Do While Not reader.IsClosed
               Dim table As New DataTable()
               CommonDataSet.Tables.Add(table)
               If Not IgnoreDataSchema Then
                  GetSchemaTable(table, reader)
               End If
               table.Load(reader, LoadOption.OverwriteChanges)
            Loop
            ' Runs after the reader has closed, when output parameter values become available.
            m_ActiveCommand.CopyParameterValues()
         End If
      End If
      MyBase.CreateNetObject(libraryKind)
   End Sub

   Friend Sub CreateFromServerCursor()
      ' The numeric cursor-type value is remapped for sp_cursoropen: 3 becomes 8 and 0 becomes 2,
      ' and other values pass through unchanged.
      Dim scrollOptions As Integer = CInt(CursorType)
      If scrollOptions = 3 Then scrollOptions = 8
      If scrollOptions = 0 Then scrollOptions = 2
      Dim concurrencyOptions As Integer = CInt(LockType)
      ' Optimistic and batch-optimistic locks both map to concurrency value 4. Other lock types
      ' keep their own numeric value.
      If LockType = ADOLockTypeEnum.adLockOptimistic OrElse LockType = ADOLockTypeEnum.adLockBatchOptimistic Then
         concurrencyOptions = 4
      End If
      ' Keyset cursors that are not read-only get 16384 added to the concurrency value.
      If CursorType = ADOCursorTypeEnum.adOpenKeyset AndAlso LockType <> ADOLockTypeEnum.adLockReadOnly Then
         concurrencyOptions += 16384
      End If

      ' SET ROWCOUNT caps the rows of the cursor query. The Finally block resets it to 0 even if
      ' opening fails, so later statements on the connection are not capped.
      If MaxRecords > 0 Then
         Dim sql As String = String.Format("SET ROWCOUNT {0}", MaxRecords)
         ExecuteTextCommand(sql, False)
      End If
      Try
         sp_cursoropen(ActiveCommand.CommandText, m_CursorHandle, scrollOptions, concurrencyOptions, m_RecordCount)
         m_DataView = Nothing
      Catch ex As Exception When ex.Message.EndsWith("is a table object.")
         sp_cursoropen("SELECT * FROM " & ActiveCommand.CommandText, m_CursorHandle, scrollOptions, concurrencyOptions, m_RecordCount)
      Finally
         If MaxRecords > 0 Then
            ExecuteTextCommand("SET ROWCOUNT 0", False)
         End If
      End Try

      ' Positions on the first row before the key check below reads Fields.
      SqlServerCursorMove(ADOEventReasonEnum.adRsnMoveFirst, 0, 0, False)
      ' The cursor is closed and the handle zeroed before throwing, so no server cursor is left
      ' open for a recordset that failed to open.
      If Fields.KeyFields.Count() = 0 OrElse Not Fields.ContainsNonNullableKey Then
         sp_cursorclose(m_CursorHandle)
         m_CursorHandle = 0
         Throw New NotSupportedException("Server-side cursors must include at least one non-nullable key column.")
      End If
      MyBase.CreateNetObject(LibraryKind)
   End Sub

   ''' <summary>
   ''' Fills the whole table in one pass. For the fill, the MaxRecords limit is written into both
   ''' the wrapper's text and the underlying DbCommand. The original text is restored before the
   ''' adapter that is kept is built.
   ''' </summary>
   Friend Sub CreateFromDataAdapter()
      BaseCatalogName = ActiveCommand.ADOConnection.DefaultDatabase
      m_DataTable = New DataTable()
      If Not EnforceConstraintsOnLoad Then
         CommonDataSet.EnforceConstraints = False
         CommonDataSet.Tables.Clear()
         CommonDataSet.Tables.Add(m_DataTable)
      End If
      Dim commandText As String = ActiveCommand.CommandText
      ActiveCommand.CommandText = ApplyMaxRecords(commandText)
      ActiveCommand.Command.CommandText = ActiveCommand.CommandText
      Dim adapter As DbDataAdapter = ADOHelpers.CreateDataAdapter(ActiveCommand)
      adapter.Fill(m_DataTable)
      ' The fill adapter is disposed at once; m_DataAdapter gets a separate adapter built from the
      ' restored command text.
      adapter.Dispose()
      ApplySortAndFilter(Sort, Filter, False)
      RemoveDataTableConstraints()
      If Not EnforceConstraintsOnLoad Then
         CommonDataSet.Tables.Remove(m_DataTable)
      End If
      ActiveCommand.CommandText = commandText
      m_DataAdapter = ADOHelpers.CreateDataAdapter(ActiveCommand)
      SetRowIndex(0)
      If m_ActiveCommand IsNot Nothing AndAlso m_ActiveCommand.CommandType = ADOCommandTypeEnum.adCmdStoredProc Then
         m_ActiveCommand.CopyParameterValues()
      End If
      MyBase.CreateNetObject(LibraryKind)
   End Sub

   ''' <summary>
   ''' The first call saves each column's AllowDBNull and then allows nulls everywhere. Later calls
   ''' find the array already filled and only clear constraints. Non-null rules are then applied by
   ''' CheckColumnConstraint rather than by the DataTable.
   ''' </summary>
   Private Sub RemoveDataTableConstraints()
      If ColumnAllowDBNull IsNot Nothing Then
         DataTable.Constraints.Clear()
         Return
      End If
      Dim columnCount As Integer = DataTable.Columns.Count
      ReDim ColumnAllowDBNull(columnCount - 1)
      For i As Integer = 0 To columnCount - 1
         Dim column As DataColumn = DataTable.Columns(i)
         ColumnAllowDBNull(i) = column.AllowDBNull
         If Not ColumnAllowDBNull(i) Then
            column.AllowDBNull = True
         End If
      Next
      DataTable.Constraints.Clear()
   End Sub

   ''' <summary>
   ''' Attaches a caller-supplied table as a standalone, disconnected recordset and moves to its
   ''' first row. A null table is rejected before any state changes.
   ''' </summary>
   Public Sub SetDataTable(ByVal table As DataTable, Optional ByVal command As DbCommand = Nothing, Optional ByVal lockType As Short = -1)
      If table Is Nothing Then
         Throw New ArgumentException("DataTable must be non-Nothing")
      End If
      DataTable = table
      SetRowIndex(0, ADOEventReasonEnum.adRsnMove)
      Standalone = True
      IsCustomDisconnectedRecordset = True
      ' -1 keeps the current lock type; any other value is cast directly to ADOLockTypeEnum.
      If lockType <> -1 Then
         m_LockType = CType(lockType, ADOLockTypeEnum)
      End If
      If command IsNot Nothing Then
         Dim adoCommand As New ADOCommand(LibraryKind)
         adoCommand.CommandText = command.CommandText
         adoCommand.CommandType = adoCommand.ToADOCommandType(command.CommandType, command.CommandText)
         Dim connection As ADOConnection = TryCast(ActiveConnection, ADOConnection)
         If connection IsNot Nothing Then
            adoCommand.ActiveConnection = ActiveConnection
            adoCommand.CommandTimeout = connection.CommandTimeout
         End If
         ' The caller's DbCommand becomes the wrapper's underlying command, and m_DataAdapter is
         ' built from that wrapper.
         adoCommand.m_Command = command
         ActiveCommandIsTemporary = True
         ActiveCommand = adoCommand
         m_DataAdapter = ADOHelpers.CreateDataAdapter(ActiveCommand)
      End If
   End Sub

   ''' <summary>
   ''' While an edit is in progress, the view may move the edited row. If the row cached at the
   ''' current index is no longer the one edited, the index is re-found with FindDataRow. If the row
   ''' is not found, the old index is kept.
   ''' </summary>
   Public ReadOnly Property RowIndex As Integer
      Get
         If EditInProgress AndAlso m_RowIndex >= 0 AndAlso m_RowIndex < DataView.Count AndAlso CurrentDataViewRow IsNot DataView(m_RowIndex) Then
            Dim index As Integer = FindDataRow(DataView, CurrentDataViewRow.Row)
            If index >= 0 Then
               m_RowIndex = index
            End If
         End If
         Return m_RowIndex
      End Get
   End Property

   ''' <summary>
   ''' Example with RecordCount 5: value 5 sets EOF only, value -1 sets BOF only, and value 2 clears
   ''' both. With RecordCount 0, both are set for any value. AddNew is reported to handlers as a
   ''' plain move.
   ''' </summary>
   Private Sub SetRowIndex(ByVal value As Integer, Optional ByVal reason As ADOEventReasonEnum = 0)
      Dim moveReason As ADOEventReasonEnum = reason
      If moveReason = ADOEventReasonEnum.adRsnAddNew Then
         moveReason = ADOEventReasonEnum.adRsnMove
      End If
      Dim status As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
      OnWillMove(moveReason, status, Me)
      ' Pending changes on the row being left are flushed first, through CheckImplicitUpdateBatch.
      If m_RowIndex >= 0 Then
         CheckImplicitUpdateBatch()
      End If
      m_RowIndex = value
      ' A row just added is treated as current, so BOF and EOF are cleared without consulting the
      ' count.
      If reason = ADOEventReasonEnum.adRsnAddNew Then
         m_BOF = False
         m_EOF = False
      Else
         Dim count As Integer = RecordCount
         m_BOF = value < 0 OrElse count = 0
         m_EOF = value >= count OrElse count = 0
      End If
      ' These per-row caches belong to the old position, so they are cleared for the accessors to
      ' rebuild them on demand.
      m_CurrentDataViewRow = Nothing
      m_CurrentResyncTableRow = Nothing
      BufferPositions = Nothing
      EditInProgress = False
      Select Case reason
         ' Only movement reasons check for end of recordset; other reasons, such as AddNew, skip
         ' it.
         Case ADOEventReasonEnum.adRsnMove, ADOEventReasonEnum.adRsnMoveFirst, ADOEventReasonEnum.adRsnMoveNext, ADOEventReasonEnum.adRsnMovePrevious, ADOEventReasonEnum.adRsnMoveLast
            CheckEndOfRecordset(m_BOF OrElse m_EOF, status, moveReason, False)
      End Select
      OnMoveComplete(moveReason, Nothing, status, Me)
   End Sub

   ''' <summary>
   ''' Writes the current record back before moving only for client-side, static, optimistic
   ''' recordsets that have a connection and sit on a real record.
   ''' </summary>
   Private Sub CheckImplicitUpdateBatch()
      If AllowImplicitUpdateBatch AndAlso CursorLocation = ADOCursorLocationEnum.adUseClient AndAlso CursorType = ADOCursorTypeEnum.adOpenStatic AndAlso LockType = ADOLockTypeEnum.adLockOptimistic AndAlso ActiveADOConnection IsNot Nothing AndAlso Not BOF AndAlso Not EOF Then
         UpdateBatch(ADOAffectEnum.adAffectCurrent)
      End If
   End Sub

   ''' <summary>
   ''' Cached until the next move. On first access it checks that a record exists and takes the view
   ''' row at m_RowIndex.
   ''' </summary>
   Friend ReadOnly Property CurrentDataViewRow As DataRowView
      Get
         If m_CurrentDataViewRow Is Nothing Then
            CheckRecordExists(False)
            m_CurrentDataViewRow = DataView(m_RowIndex)
         End If
         Return m_CurrentDataViewRow
      End Get
   End Property

   ''' <summary>
   ''' Finds the ResyncTable row whose primary-key values equal the current row's by a linear scan,
   ''' and caches it until the next move. Returns Nothing when there is no ResyncTable or no row
   ''' matches.
   ''' </summary>
   Friend ReadOnly Property CurrentResyncTableRow As DataRow
      Get
         If m_CurrentResyncTableRow Is Nothing AndAlso ResyncTable IsNot Nothing Then
            Dim currentRow As DataRow = CurrentDataViewRow.Row
            For Each row As DataRow In ResyncTable.Rows
               Dim match As Boolean = True
               For Each keyColumn As DataColumn In ResyncTable.PrimaryKey
                  Dim columnName As String = keyColumn.ColumnName
                  If Not Object.Equals(row(columnName), currentRow(columnName)) Then
                     match = False
                     Exit For
                  End If
               Next
               If match Then
                  m_CurrentResyncTableRow = row
                  Exit For
               End If
            Next
         End If
         Return m_CurrentResyncTableRow
      End Get
   End Property

   ''' <summary>
   ''' Forward-only read-only recordsets read straight from the open reader after any pending read.
   ''' All others read the cached view row, after checking that it is not deleted.
   ''' </summary>
   Friend Function GetCurrentRowField(ByVal fieldIndex As Integer) As Object
      If IsForwardOnlyReadOnly() Then
         CheckRecordExists(False)
         CheckPendingRead()
         Return DataReader.GetValue(fieldIndex)
      Else
         CheckRecordIsNotDeleted()
         Return CurrentDataViewRow(fieldIndex)
      End If
   End Function

   ''' <summary>
   ''' Order: read-only check, WillChangeRecord and WillChangeField, the null check, the assignment,
   ''' then the complete events. A read-only column fails before any event fires.
   ''' </summary>
   Friend Sub SetCurrentRowField(ByVal fieldIndex As Integer, ByVal value As Object)
      value = ADOHelpers.GetRealValue(value)
      CheckRecordIsUpdatable()
      If CurrentDataViewRow.Row.Table.Columns(fieldIndex).ReadOnly Then
         ADOException.MultipleStepOperation(-2147217887)
      End If
      Dim reason As ADOEventReasonEnum = ADOEventReasonEnum.adRsnUpdate
      Dim recordsAffected As Integer = 1
      ' Returns whether WillChangeRecord was raised. RecordChangeComplete is raised only in that
      ' case, keeping the two events paired.
      Dim willChangeRecordFired As Boolean = FireWillChangeRecord(reason, recordsAffected, ADOEventStatusEnum.adStatusOK, Me)
      Dim status As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
      Dim changedFields() As Object = New Object() {Fields(fieldIndex)}
      OnWillChangeField(1, changedFields, status, Me)
      Dim row As DataRow = CurrentDataViewRow.Row
      Dim constraintChecked As Boolean = False
      Dim pendingError As Exception = Nothing
      Try
         ' An error from the null check is rethrown after the complete events. If the check passed
         ' but the assignment fails, the error is only reported through FieldChangeComplete with
         ' adStatusErrorsOccurred.
         constraintChecked = CheckColumnConstraint(row, fieldIndex, value)
         EditInProgress = True
         row(fieldIndex) = value
         OnFieldChangeComplete(1, changedFields, Nothing, status, Me)
      Catch ex As Exception
         If Not constraintChecked Then
            pendingError = ex
         End If
         OnFieldChangeComplete(1, changedFields, New ADOError(ex), ADOEventStatusEnum.adStatusErrorsOccurred, Me)
      End Try
      If willChangeRecordFired Then
         OnRecordChangeComplete(reason, recordsAffected, Nothing, status, Me)
      End If
      If pendingError IsNot Nothing Then
         Throw pendingError
      End If
   End Sub

   ''' <summary>
   ''' Values come back in fieldList order, each read through GetCurrentRowField, so forward-only
   ''' recordsets still read from the live reader.
   ''' </summary>
   Friend Function GetCurrentRowFields(ByVal fieldList As Object) As Object()
      Dim indexes() As Integer = Fields.GetFieldIndexes(fieldList, False)
      Dim values(indexes.Length - 1) As Object
      For i As Integer = 0 To indexes.Length - 1
         values(i) = GetCurrentRowField(indexes(i))
      Next
      Return values
   End Function

   ''' <summary>
   ''' Assigns several fields as a unit. Example with three fields where the second fails: the first
   ''' is restored to its old value, the third is never assigned, and the status becomes
   ''' adStatusErrorsOccurred.
   ''' </summary>
   Friend Sub SetCurrentRowFields(ByVal fieldList As Object, ByVal values As Object)
      Dim indexes() As Integer = Fields.GetFieldIndexes(fieldList, False)
      Dim count As Integer = indexes.Length
      ' After unwrapping, values must be an object array with at least as many items as fieldList
      ' names; anything that is not an object array raises WrongArgument.
      Dim newValues() As Object = TryCast(ADOHelpers.GetRealValue(values), Object())
      If newValues Is Nothing Then
         ADOException.WrongArgument()
      End If
      Dim reason As ADOEventReasonEnum = ADOEventReasonEnum.adRsnUpdate
      Dim recordsAffected As Integer = 1
      Dim willChangeRecordFired As Boolean = FireWillChangeRecord(reason, recordsAffected, ADOEventStatusEnum.adStatusOK, Me)
      Dim status As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
      Dim changedFields(indexes.Length - 1) As Object
      For i As Integer = 0 To count - 1
         changedFields(i) = Fields(indexes(i))
      Next
      OnWillChangeField(count, changedFields, status, Me)
      EditInProgress = True
      Dim oldValues(count - 1) As Object
      Dim row As DataRow = CurrentDataViewRow.Row
      Dim pendingError As Exception = Nothing
      For i As Integer = 0 To count - 1
         Dim columnIndex As Integer = indexes(i)
         oldValues(i) = row(columnIndex)
         Dim constraintChecked As Boolean = False
         Try
            constraintChecked = CheckColumnConstraint(row, columnIndex, newValues(i))
            row(columnIndex) = newValues(i)
         Catch ex As Exception
            If Not constraintChecked Then
               pendingError = ex
            End If
            ' restore the values already assigned
            For j As Integer = 0 To i - 1
               row(indexes(j)) = oldValues(j)
            Next
            status = ADOEventStatusEnum.adStatusErrorsOccurred
            Exit For
         End Try
      Next
      OnFieldChangeComplete(count, changedFields, Nothing, status, Me)
      If willChangeRecordFired Then
         OnRecordChangeComplete(reason, recordsAffected, Nothing, status, Me)
      End If
      If pendingError IsNot Nothing Then
         Throw pendingError
      End If
   End Sub

   Public Property AllowImplicitUpdateBatch As Boolean
      Get
         Return m_AllowImplicitUpdateBatch
      End Get
      Set(ByVal value As Boolean)
         m_AllowImplicitUpdateBatch = value
      End Set
   End Property

   ''' <summary>
   ''' Active only once ColumnAllowDBNull has been saved. A null value, in the IsNull6 sense,
   ''' written to an originally non-nullable column raises NonNullableColumn. Returning True tells
   ''' callers the check passed, so they can tell its errors from assignment errors.
   ''' </summary>
   Private Function CheckColumnConstraint(ByVal row As DataRow, ByVal columnIndex As Integer, ByVal value As Object) As Boolean
      If ColumnAllowDBNull IsNot Nothing AndAlso Not ColumnAllowDBNull(columnIndex) AndAlso VB6VariantMethods.IsNull6(value) Then
         ADOException.NonNullableColumn()
      End If
      Return True
   End Function

   ''' <summary>
   ''' Forward-only readers never hold added rows. Server cursors check the table's first row, and
   ''' client recordsets check the current view row.
   ''' </summary>
   Friend Function IsAddedRow() As Boolean
      If IsForwardOnlyReadOnly() Then
         Return False
      ElseIf IsServerCursor() Then
         Return CurrentCursorRow IsNot Nothing AndAlso CurrentCursorRow.RowState = DataRowState.Added
      Else
         Return CurrentDataViewRow.Row.RowState = DataRowState.Added
      End If
   End Function

   ''' <summary>
   ''' Creates a zeroed offset array on first use after each move, so every field's chunked read of
   ''' a new record starts at offset 0.
   ''' </summary>
   Private Function GetBufferPosition(ByVal fieldIndex As Integer) As Integer
      If BufferPositions Is Nothing Then
         ReDim BufferPositions(Fields.Count - 1)
      End If
      Return BufferPositions(fieldIndex)
   End Function

   ''' <summary>
   ''' Example with a 250-character text and length 100: calls return characters 0–99, then 100–199,
   ''' then 150–249's last 50 (200–249), which marks the field done. A fourth call returns DBNull
   ''' until the next move.
   ''' </summary>
   Friend Function GetLongFieldChunk(ByVal fieldIndex As Integer, ByVal length As Integer) As Object
      Dim position As Integer = GetBufferPosition(fieldIndex)
      If position < 0 Then
         Return DBNull.Value
      End If
      Dim readCount As Integer
      Dim chunk As Object
      Dim isBinary As Boolean = Fields(fieldIndex).IsLongBinaryField()
      If IsForwardOnlyReadOnly() Then
         CheckRecordExists(False)
         If isBinary Then
            Dim buffer(length - 1) As Byte
            ' GetBytes and GetChars report how many items they read; a short read trims the buffer
            ' so the chunk holds only real data.
            readCount = CInt(DataReader.GetBytes(fieldIndex, position, buffer, 0, length))
            If readCount < length Then
               ReDim Preserve buffer(readCount - 1)
            End If
            chunk = buffer
         Else
            Dim chars(length - 1) As Char
            readCount = CInt(DataReader.GetChars(fieldIndex, position, chars, 0, length))
            If readCount < length Then
               ReDim Preserve chars(readCount - 1)
            End If
            chunk = New String(chars)
         End If
      Else
         CheckRecordIsNotDeleted()
         If isBinary Then
            Dim data() As Byte = TryCast(GetCurrentRowField(fieldIndex), Byte())
            If data Is Nothing Then
               ADOException.InvalidContext()
            End If
            ' Reads from the full cached value; near the end the chunk is shorter than length.
            readCount = Math.Min(data.Length - position, length)
            Dim buffer(readCount - 1) As Byte
            Array.Copy(data, position, buffer, 0, readCount)
            chunk = buffer
         Else
            Dim text As String = TryCast(GetCurrentRowField(fieldIndex), String)
            If text Is Nothing Then
               ADOException.InvalidContext()
            End If
            readCount = Math.Min(text.Length - position, length)
            chunk = text.Substring(position, readCount)
         End If
      End If
      ' A short chunk means the value is used up, so -1 is stored; otherwise the offset advances
      ' by length for the next call.
      If readCount < length Then
         position = -1
      Else
         position += length
      End If
      BufferPositions(fieldIndex) = position
      Return chunk
   End Function

End Class
