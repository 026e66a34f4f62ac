' Implements the core ADO-style Recordset operations over ADO.NET objects: reading the record
' status, declaring dynamic properties, opening, closing, navigating, saving, and extracting rows
' as arrays or delimited strings. Open settles the source, connection, cursor type, lock type and
' cursor location, checks them, builds a command if none was given, and then runs OpenCore on the
' caller's thread or on a new thread. Each navigation method has three branches. Forward-only
' read-only recordsets read from DataReader, server cursors go through SqlServerCursorMove, and
' all other recordsets set an index into DataView with SetRowIndex. Save and Open share
' RecordsetSaveHelper for the binary and XML formats, and SavedDestination remembers where the
' last load or save happened.
Imports System.Data.Common
Imports System.IO
Imports System.Text
Imports System.Threading
Imports DorteTia.VB6Library

Partial Public Class ADORecordset
    Inherits ADOElementBase

#Region "Internal fields"

#End Region

#Region "General"

    ''' <summary>
    ''' Returns an ADORecordStatusEnum value for the current row. Forward-only read-only recordsets
    ''' always report 0, and server cursors report only deletion. Client cursors map the DataRow
    ''' state and can add a concurrency flag. For example, a Modified row whose RowError starts with
    ''' "Concurrency violation:" yields adRecModified Or adRecConcurrencyViolation.
    ''' </summary>
    Public ReadOnly Property Status As Integer
        Get
            ADOTrace.TraceMethod(Me)
            ADOHelpers.CheckIsOpen(Me)
            Dim result As Integer
            If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
                result = 0
            Else
                ' Reads the row behind the current DataView position, so the recordset must be
                ' positioned on a record.
                Dim row As DataRow = CurrentDataViewRow.Row
                Dim recordStatus As ADORecordStatusEnum = ADORecordStatusEnum.adRecUnmodified
                If ADOHelpers.IsServerCursor(Me) Then
                    If row.RowState = DataRowState.Deleted Then
                        result = ADORecordStatusEnum.adRecDBDeleted
                    Else
                        result = 0
                    End If
                Else
                    Select Case row.RowState
                        Case DataRowState.Unchanged
                            recordStatus = ADORecordStatusEnum.adRecUnmodified
                        Case DataRowState.Added
                            recordStatus = ADORecordStatusEnum.adRecNew
                        Case DataRowState.Deleted
                            recordStatus = ADORecordStatusEnum.adRecDeleted
                        Case DataRowState.Modified
                            recordStatus = ADORecordStatusEnum.adRecModified
                        ' A detached row is not yet part of the table, so it is reported like a
                        ' newly added record.
                        Case DataRowState.Detached
                            recordStatus = ADORecordStatusEnum.adRecNew
                    End Select
                    ' The concurrency flag is ORed onto whatever state was mapped above, so
                    ' callers test it as a bit rather than by equality.
                    If row.HasErrors AndAlso row.RowError.StartsWith("Concurrency violation:") Then
                        recordStatus = recordStatus Or ADORecordStatusEnum.adRecConcurrencyViolation
                    End If
                    result = recordStatus
                End If
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Declares eight dynamic properties with default values, and every one is marked required,
    ''' readable and writable.
    ''' </summary>
    Protected Friend Overrides Sub RefreshProperties(properties As ADOProperties)
        Dim attr As ADOPropertyAttributesEnum = ADOPropertyAttributesEnum.adPropRequired Or
            ADOPropertyAttributesEnum.adPropRead Or ADOPropertyAttributesEnum.adPropWrite
        ' The defaults are update criteria by updated columns, empty unique table, schema, catalog
        ' and resync command, resync on auto-increment values, and preserve on commit and on
        ' abort.
        Dim aUpdateCriteria As ADOADCPROP_UPDATECRITERIA_ENUM = ADOADCPROP_UPDATECRITERIA_ENUM. _
            adCriteriaUpdCols
        Dim aUniqueTable As String = ""
        Dim aUniqueSchema As String = ""
        Dim aUniqueCatalog As String = ""
        Dim aResyncCommand As String = ""
        Dim aUpdateResync As ADOADCPROP_UPDATERESYNC_ENUM = ADOADCPROP_UPDATERESYNC_ENUM. _
            adResyncAutoIncrement
        With properties
            .Add("Update Criteria", ADODataTypeEnum.adInteger, attr, aUpdateCriteria)
            .Add("Unique Table", ADODataTypeEnum.adBSTR, attr, aUniqueTable)
            .Add("Unique Schema", ADODataTypeEnum.adBSTR, attr, aUniqueSchema)
            .Add("Unique Catalog", ADODataTypeEnum.adBSTR, attr, aUniqueCatalog)
            .Add("Resync Command", ADODataTypeEnum.adBSTR, attr, aResyncCommand)
            .Add("Update Resync", ADODataTypeEnum.adInteger, attr, aUpdateResync)
            .Add("Preserve On Commit", ADODataTypeEnum.adBoolean, attr, True)
            .Add("Preserve On Abort", ADODataTypeEnum.adBoolean, attr, True)
        End With
    End Sub

#End Region

#Region "Open"

    ''' <summary>
    ''' Every argument is optional, and -1 or Nothing means "use the current property value". A
    ''' stream source or an existing Fields collection takes a short path and returns early.
    ''' Otherwise the command type, cursor location, cursor type and lock type are settled and
    ''' checked before OpenCore runs. Async options start OpenCore on a separate thread.
    ''' </summary>
    Public Sub Open(Optional source As Object = Nothing,
        Optional activeConnection As Object = Nothing,
        Optional cursorType As ADOCursorTypeEnum = -1,
        Optional lockType As ADOLockTypeEnum = -1,
        Optional options As Integer = -1)

        ' Keeps the arguments as they were passed, before GetRealValue unwraps them below.
        OpenArguments = New Object() {source, activeConnection, cursorType, lockType}

        source = ADOHelpers.GetRealValue(source)
        activeConnection = ADOHelpers.GetRealValue(activeConnection)

        ADOTrace.TraceMethod(Me, source, activeConnection, cursorType, lockType, options)

        ' An ADOStream source restores a recordset saved earlier in binary format. The stream must
        ' already be open, and no connection may be given.
        Dim st As ADOStream = TryCast(source, ADOStream)
        If st IsNot Nothing Then
            ' We use an embedded RecordsetSaveHelper object to save/restore
            ' recordset from binary format.
            If st.State = ADOObjectStateEnum.adStateClosed _
                OrElse activeConnection IsNot Nothing Then
                ' These arguments are different in this context
                ADOException.WrongArgument()
            End If
            Dim saveHelper As New RecordsetSaveHelper
            saveHelper.DeserializeFromBinary(st.Stream)
            saveHelper.ToRecordset(Me)
            ' A restored recordset is always client-side, static, batch-optimistic and standalone,
            ' whatever cursor or lock arguments were passed.
            m_CursorLocation = ADOCursorLocationEnum.adUseClient
            m_CursorType = ADOCursorTypeEnum.adOpenStatic
            m_LockType = ADOLockTypeEnum.adLockBatchOptimistic
            Standalone = True
            Exit Sub
        End If

        ' Remembers whether the caller passed a connection explicitly, before it is defaulted from
        ' the property. The command check further down needs to know this.
        Dim originalActiveConnection As Object = activeConnection

        ' Useful shortcut for rs.Open with no arguments.
        If source Is Nothing Then source = Me.Source
        If activeConnection Is Nothing Then activeConnection = Me.ActiveConnection
        ' Defaults the cursor type from the property. The lock type is defaulted later, and the
        ' resolved cursor type may still be upgraded below.
        If cursorType = -1 Then cursorType = Me.CursorType

        ' A recordset built by adding fields, with no source or connection anywhere, opens as an
        ' empty in-memory table.
        If m_Fields IsNot Nothing AndAlso Fields.Count > 0 AndAlso
            source Is Nothing AndAlso activeConnection Is Nothing Then
            ' Recordset created with CreateFields()
            Open_Standalone()
            Exit Sub
        End If

        ' Release the ADO Fields collection.
        m_Fields = Nothing

        ' TryCast sorts the source into command object or SQL text, and the connection into
        ' connection object or connection string. Each pair is later checked so that at least one
        ' member is set.
        Dim command As ADOCommand = TryCast(source, ADOCommand)
        Dim commandText As String = TryCast(source, String)
        Dim connection As ADOConnection = TryCast(activeConnection, ADOConnection)
        Dim connectionString As String = TryCast(activeConnection, String)
        ' Mask of every command-type bit. options may mix command-type bits with execute-option
        ' bits, and this mask keeps only the command type.
        Dim effectiveCommandType As ADOCommandTypeEnum =
            ADOCommandTypeEnum.adCmdText Or
            ADOCommandTypeEnum.adCmdTable Or
            ADOCommandTypeEnum.adCmdStoredProc Or
            ADOCommandTypeEnum.adCmdUnknown Or
            ADOCommandTypeEnum.adCmdFile Or
            ADOCommandTypeEnum.adCmdTableDirect
        Dim commandType As ADOCommandTypeEnum = ADOCommandTypeEnum.adCmdUnknown
        ' For example, options = adCmdText Or an async execute bit gives commandType = adCmdText.
        If options <> -1 AndAlso (options And effectiveCommandType) Then
            commandType = options And effectiveCommandType
        End If
        Try
            ' With no explicit command type and no connection, a text source naming an existing
            ' file is treated as a saved recordset file. Any exception from the path check leaves
            ' the type unknown, so the text is handled as a command.
            If commandType = ADOCommandTypeEnum.adCmdUnknown AndAlso
                Not String.IsNullOrEmpty(commandText) AndAlso
                activeConnection Is Nothing AndAlso
                IO.File.Exists(ADOHelpers.GetAbsolutePath(commandText)) Then

                commandType = ADOCommandTypeEnum.adCmdFile
            End If
        Catch ex As Exception
            ' Silent error
        End Try

        ' Loads a persisted recordset from disk and remembers the file name, so a later Save with
        ' no destination writes back to the same file.
        If commandType = ADOCommandTypeEnum.adCmdFile Then
            ' We use an embedded RecordsetSaveHelper object to save/restore
            ' recordset from binary format.
            Dim fileName As String = ADOHelpers.GetAbsolutePath(commandText)
            Dim saveHelper As New RecordsetSaveHelper
            saveHelper.DeserializeFromFile(fileName)
            saveHelper.ToRecordset(Me)
            Me.SavedDestination = fileName
            Exit Sub
        End If

        ' Only fills the Source property when it is empty, so a previously assigned source is not
        ' replaced by the argument.
        If Me.Source Is Nothing Then Me.Source = source

        ' SourceSql holds the text that will actually run, either the string source or the
        ' command's CommandText.
        Me.SourceSql = commandText
        If command IsNot Nothing Then Me.SourceSql = command.CommandText

        Dim eventStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK

        If connection IsNot Nothing Then
            ' Keeps the command object or the text variable in step with SourceSql before
            ' execution.
            If command IsNot Nothing Then command.CommandText = Me.SourceSql Else commandText = Me.SourceSql
        End If

        ' Unlike cursorType, the lock type is defaulted only here. An unset options value becomes
        ' 0, meaning no command-type or execute bits.
        If lockType = -1 Then lockType = Me.LockType
        If options = -1 Then
            options = 0
        End If
        If options <> -1 AndAlso (options And effectiveCommandType) Then
            commandType = options And effectiveCommandType
        End If
        If command IsNot Nothing Then command.CommandText = Me.SourceSql Else commandText = Me.SourceSql

        ' Works on a local copy of the cursor location so that the property itself is only changed
        ' inside OpenCore.
        Dim _CursorLocation = Me.CursorLocation
        ' A location assigned explicitly on the recordset wins. Otherwise the connection's
        ' location is inherited.
        If Not CursorLocationHasBeenAssigned AndAlso connection IsNot Nothing Then
            ' Otherwise, set this Recordset CursorLocation as Connection's.
            _CursorLocation = connection.CursorLocation
        End If
        ' This global property prevails on other values.
        If ADOConfig.ODBCForceCursorClient Then
            ' The configuration switch overrides both the explicit and the inherited location.
            _CursorLocation = ADOCursorLocationEnum.adUseClient
        End If

        ' Adjust CursorType and CursorLocation for various DBMS.
        If _CursorLocation = ADOCursorLocationEnum.adUseServer _
            AndAlso cursorType = ADOCursorTypeEnum.adOpenStatic _
            AndAlso lockType <> ADOLockTypeEnum.adLockReadOnly Then
            ' Static server cursor don't exists, upgrade to keyset cursor.
            cursorType = ADOCursorTypeEnum.adOpenKeyset
        ElseIf connection IsNot Nothing AndAlso
            Not ADOHelpers.IsSqlServerConnection(connection) AndAlso
            _CursorLocation = ADOCursorLocationEnum.adUseServer AndAlso
            cursorType = ADOCursorTypeEnum.adOpenForwardOnly AndAlso
            lockType <> ADOLockTypeEnum.adLockReadOnly Then
            ' Updatable forward-only server cursor: upgrade to keyset cursor.
            cursorType = ADOCursorTypeEnum.adOpenKeyset
        End If

        ' A command carries its own connection. An explicit, different connection raises an error,
        ' and otherwise the command's connection is used.
        If command IsNot Nothing Then
            If originalActiveConnection IsNot Nothing _
                AndAlso originalActiveConnection IsNot command.ActiveConnection Then
                ADOException.CannotChangeActiveConnection()
            Else
                connection = command.ActiveConnection
                activeConnection = connection
            End If
            ' Client cursors on a command are always static, and pessimistic locking is turned
            ' into batch-optimistic.
            If _CursorLocation = ADOCursorLocationEnum.adUseClient Then
                ' Use static cursor for client-side cursors.
                cursorType = ADOCursorTypeEnum.adOpenStatic
                If lockType = ADOLockTypeEnum.adLockPessimistic Then lockType = ADOLockTypeEnum.adLockBatchOptimistic
            End If
        End If

        ' Check the current command parameters.
        If source Is Nothing Then
            ' Neither an argument nor the Source property supplied a source, so it raises an error
            ' with this code.
            ADOException.Raise(-2147217908, Nothing, Nothing)
        ElseIf command Is Nothing AndAlso commandText Is Nothing Then
            ADOException.WrongArgument()
        End If

        ' Besides being present, the connection must be an ADOConnection or a string, and an
        ' ADOConnection must already be open.
        If activeConnection Is Nothing Then
            ADOException.InvalidConnection()
        ElseIf connection Is Nothing AndAlso connectionString Is Nothing Then
            ADOException.WrongArgument()
        ElseIf connection IsNot Nothing AndAlso Not ADOHelpers.IsOpen(connection) Then
            ADOException.InvalidConnection()
        End If

        ' Sort and Filter work only on the client-side DataView, so they are refused for server
        ' cursors.
        If _CursorLocation = ADOCursorLocationEnum.adUseServer _
            AndAlso (Sort <> "" OrElse IsFilterActive()) Then
            ADOException.UnsupportedFilterAndSort()
        End If

        ' A connection string opens a fresh ADOConnection of the same library kind just for this
        ' recordset.
        If connection Is Nothing AndAlso connectionString IsNot Nothing Then
            ' Open a new ADOConnection for this Recordset.
            connection = New ADOConnection(LibraryKind, connectionString)
            connection.Open(Nothing, Nothing, Nothing, -1)
        End If

        ' Final check of the cursor type, cursor location and lock type combination against the
        ' connection.
        ADOHelpers.CheckCursorType(connection, cursorType, _CursorLocation, lockType)

        ' Save the lock type.
        Me.LockType = lockType
        ' Keeps the previous CursorType property value so that Close can restore it after the
        ' resolved type is applied.
        Me.SaveCursorType = Me.CursorType
        Me.CursorType = cursorType

        ' When a SELECT command is specified, we create a temporary
        ' ADOCommand object.
        If command Is Nothing Then
            ' A text source gets a temporary command that inherits the connection's timeout. The
            ' temporary flag makes Close dispose it.
            command = New ADOCommand(connection.LibraryKind)
            command.ActiveConnection = connection
            command.CommandText = commandText
            command.CommandType = commandType
            command.CommandTimeout = connection.CommandTimeout
            Me.ActiveCommandIsTemporary = True
        ElseIf options And effectiveCommandType Then
            command.CommandType = commandType
        End If
        ' Set the current command.
        Me.ActiveCommand = command

        ' The arguments are packed into one object because a thread start routine takes a single
        ' parameter.
        Dim args = New Object() {connection, eventStatus, options, _CursorLocation}
        If ADOHelpers.IsAsyncCommand(options) Then
            OpenThread = New Thread(AddressOf OpenCore)
            OpenThread.Start(args)
        Else
            OpenCore(args)
        End If

    End Sub

    ''' <summary>
    ''' Performs the actual open, on the caller's thread or on the async thread. It sets the
    ''' resolved cursor location first because CreateNetObject builds the lower objects according to
    ''' it. It then links the recordset to its connection and fires FetchComplete for async fetch,
    ''' the recordset-change events for forward-only read-only cursors, and the move events. The
    ''' previous cursor location is restored only on failure.
    ''' </summary>
    Private Sub OpenCore(args As Object)
        Dim argsArray() As Object = args
        Dim connection As ADOConnection = argsArray(0)
        Dim eventStatus As ADOEventStatusEnum = argsArray(1)
        Dim options As Integer = argsArray(2)
        Dim _CursorLocation As ADOCursorLocationEnum = argsArray(3)

        ' Force CursorLocation so that all lower object are correctly initialized.
        Dim savedCursorLocation = Me.CursorLocation
        Me.CursorLocation = _CursorLocation

        Try
            ' Create a new object.
            CreateNetObject(LibraryKind)
            ' Set the current connection.
            m_ActiveConnection = Me.ActiveCommand.ActiveConnection
            If m_ActiveConnection IsNot Nothing Then
                ' Registers this recordset as a child of the connection that actually executed the
                ' command.
                m_ActiveConnection.AddChildRecordset(Me)
            End If
            ' Clears the thread reference once the data is available, on both the synchronous and
            ' the async path.
            OpenThread = Nothing
            If options And (ADOExecuteOptionEnum.adAsyncFetch Or ADOExecuteOptionEnum.adAsyncFetchNonBlocking) Then
                ' In async fetch mode, we raise the FetchComplete event.
                OnFetchComplete(Nothing, eventStatus, Me)
            End If

            If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
                ' Fire events immediately after opening forward-only recordsets
                eventStatus = ADOEventStatusEnum.adStatusOK
                OnWillChangeRecordset(ADOEventReasonEnum.adRsnMove, eventStatus, Me)
                OnRecordsetChangeComplete(ADOEventReasonEnum.adRsnMove, Nothing, eventStatus, Me)
            End If
            ' Fire move events
            eventStatus = ADOEventStatusEnum.adStatusOK
            OnWillMove(ADOEventReasonEnum.adRsnMove, eventStatus, Me)
            OnMoveComplete(ADOEventReasonEnum.adRsnMove, Nothing, eventStatus, Me)

        Catch ex1 As System.Threading.ThreadAbortException
            ' We reset the object to the closed status
            OpenThread = Nothing
            m_CursorLocation = savedCursorLocation
            m_ActiveCommand = Nothing
        Catch ex As Exception
            ' We reset the object to the closed status
            OpenThread = Nothing
            m_CursorLocation = savedCursorLocation
            m_ActiveCommand = Nothing
            ' Prepare detail about the error and report or rethrow the exception.
            Dim err As ADOError = New ADOError(ex)
            ' Async callers have no stack to catch the error, so it is delivered through
            ' FetchComplete. Synchronous callers get the original exception rethrown.
            If ADOHelpers.IsAsyncCommand(options) Then
                OnFetchComplete(err, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
            Else
                Throw
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Reads a table from a file in either format. The format suggested by the .xml extension is
    ''' tried first, and the other format is tried from the start of the stream if that fails. The
    ''' file stream is closed in every case.
    ''' </summary>
    Private Function ReadDataTable(fileName As String) As DataTable
        If Not File.Exists(fileName) Then ADOException.FileCannotBeFound(fileName)
        Dim fileStream As New FileStream(fileName, FileMode.Open)

        ' XML readers checks first bytes and may throw if file is not XML text.
        ' When the filename has extension .xml, we check XML first...
        Dim xmlFirst As Boolean = ADOHelpers.IsAnyOf(
            Path.GetExtension(fileName), ".xml")
        Try
            Return ReadDataTable(fileStream, xmlFirst)
        Catch ex As Exception
            ' ...by any chance, the above method may throw an
            ' exception if the file format is incorrect. So we check
            ' both formats before giving up.
            fileStream.Position = 0
            Return ReadDataTable(fileStream, Not xmlFirst)
        Finally
            If fileStream IsNot Nothing Then fileStream.Close()
        End Try
    End Function

    ''' <summary>
    ''' Tries binary first and then XML, rewinding the ADOStream between the two attempts.
    ''' </summary>
    Private Function ReadDataTable(sourceStream As ADOStream) As DataTable
        ' XML readers checks first bytes and may throw if file is not XML text.
        Try
            Return ReadDataTable(sourceStream.Stream, False)
        Catch ex As Exception
            ' So we check both formats before giving up.
            sourceStream.Position = 0
            Return ReadDataTable(sourceStream.Stream, True)
        End Try
    End Function

    ''' <summary>
    ''' XML mode reads the schema and then the data from the same stream. Binary mode deserializes a
    ''' DataTable object with BinaryFormatter.
    ''' </summary>
    Private Function ReadDataTable(stream As Stream,
        xmlFormat As Boolean) As DataTable

        Dim table As New DataTable
        If xmlFormat Then
            table.ReadXmlSchema(stream)
            table.ReadXml(stream)
        Else
            Dim d As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            table = DirectCast(d.Deserialize(stream), DataTable)
        End If
        Return table
    End Function

    ''' <summary>
    ''' Builds an empty DataTable whose columns match the existing Fields. Each column gets its .NET
    ''' type, the maximum length for strings, and nullability from the field attributes.
    ''' </summary>
    Private Sub Open_Standalone()
        ' NOTE: Fields collection already exists.

        Standalone = True
        Dim table As New DataTable

        For Each field As ADOField In Me.Fields
            Dim col As DataColumn = table.Columns.Add(field.Name)
            Dim fieldType As ADODataTypeEnum = field.m_Type
            col.DataType = ADOHelpers.NetTypeFromAdoFieldType(fieldType)
            ' The defined size limits string columns only, and a size of 0 means no limit.
            If col.DataType Is GetType(String) AndAlso field.DefinedSize > 0 Then
                col.MaxLength = field.DefinedSize
            End If
            ' The evaluated attributes are written back onto the field, so the AllowDBNull test on
            ' the next line uses the adjusted flags.
            field.Attributes = ADOHelpers.EvalStandaloneFieldAttributes(
                fieldType, field.Attributes)
            ' A column accepts DBNull if the field is either nullable or may-be-null.
            col.AllowDBNull = (field.Attributes And (ADOFieldAttributeEnum.adFldIsNullable Or ADOFieldAttributeEnum.adFldMayBeNull))
        Next

        ' Empty table cannot have any constraints
        m_DataTable = table
        RemoveDataTableConstraints()

        m_CursorLocation = ADOCursorLocationEnum.adUseClient
        m_CursorType = ADOCursorTypeEnum.adOpenStatic
        m_LockType = ADOLockTypeEnum.adLockBatchOptimistic

        Standalone = True
        ' The new table has no rows, so the recordset starts at EOF.
        m_EOF = True

    End Sub

#End Region

    ''' <summary>
    ''' Releases the server cursor handle and then deals with the active command. A temporary
    ''' command is disposed, while a user command gets its parameter values copied back. The
    ''' recordset is then disposed or only reset, the cursor type saved by Open is restored, and the
    ''' close event is raised.
    ''' </summary>
    Public Sub Close()
        ADOTrace.TraceMethod(Me)
        ADOHelpers.CheckIsOpen(Me)
        If ADOHelpers.IsServerCursor(Me) Then
            sp_cursorclose(CursorHandle)
        End If

        ' Close the command, if any.
        If m_ActiveCommand IsNot Nothing Then
            If ActiveCommandIsTemporary Then
                m_ActiveCommand.Dispose()
                m_ActiveCommand = Nothing
            Else
                m_ActiveCommand.CopyParameterValues()
            End If
        End If

        If DisposeRecordsetOnClose Then
            Dispose(True)
        Else
            Me.CleanupCloseVariables()
        End If
        ' Puts back the CursorType property value that Open saved before applying the resolved
        ' type.
        m_CursorType = Me.SaveCursorType

        If IsNumeric(Me.Filter) Then
            ' ADO sets numeric Filter values to 0 upon close.
            m_Filter = 0
        End If

        OnRecordsetChangeComplete(ADOEventReasonEnum.adRsnClose, Nothing, ADOEventStatusEnum.adStatusOK, Me)
    End Sub

#Region "Navigation"

    ''' <summary>
    ''' A forward-only reader cannot rewind, so if it has already moved past the start it is closed
    ''' and CreateNetObject builds a new one. The query therefore runs again. Right after opening
    ''' this does nothing, and WillMove is skipped, but MoveComplete still fires.
    ''' </summary>
    Public Sub MoveFirst()
        ADOTrace.TraceMethod(Me)

        ADOHelpers.CheckIsOpen(Me)

        If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
            Dim eventStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
            If Not Me.AtFirstRecord Then
                ' We allow calling MoveFirst when Move Next
                '   has not been called yet
                OnWillMove(ADOEventReasonEnum.adRsnMoveFirst, eventStatus, Me)
            End If
            If Not Me.AtFirstRecord Then
                ' Close existing DataReader and recreate a new one
                DataReader.Close()
                CreateNetObject(Me.LibraryKind)
            End If
            OnMoveComplete(ADOEventReasonEnum.adRsnMoveFirst, Nothing, eventStatus, Me)
        ElseIf ADOHelpers.IsServerCursor(Me) Then
            Dim reason As ADOEventReasonEnum = ADOEventReasonEnum.adRsnMoveFirst
            Dim numRecords As Integer = 0
            Dim start As Integer = 0
            ' Server cursors move through the cursor with a zero record count and start.
            SqlServerCursorMove(reason, numRecords, start, True)
        Else
            ' All other cursor types support Bookmarks
            SetRowIndex(0, ADOEventReasonEnum.adRsnMoveFirst)
        End If
    End Sub

    ''' <summary>
    ''' Forward-only cursors refuse MoveLast, and bookmarkable cursors jump to index RecordCount -
    ''' 1.
    ''' </summary>
    Public Sub MoveLast()
        ADOTrace.TraceMethod(Me)

        ADOHelpers.CheckIsOpen(Me)

        If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
            ' Client-side forward-only rowsets do not support MoveLast
            ADOException.NoBackwardFetching()
        ElseIf ADOHelpers.IsServerCursor(Me) Then
            Dim reason As ADOEventReasonEnum = ADOEventReasonEnum.adRsnMoveLast
            Dim numRecords As Integer = 0
            Dim start As Integer = 0
            SqlServerCursorMove(reason, numRecords, start, True)
        Else
            SetRowIndex(Me.RecordCount - 1, ADOEventReasonEnum.adRsnMoveLast)
        End If
    End Sub

    ''' <summary>
    ''' Forward-only read-only cursors advance the DataReader and bracket the read with events.
    ''' Server cursors use the server cursor move. Other cursors compute the next DataView index.
    ''' </summary>
    Public Sub MoveNext()
        ADOTrace.TraceMethod(Me)

        ADOHelpers.CheckIsOpen(Me)

        If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
            ' Fire move and recordset change events around the read.
            Dim eventStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
            OnWillMove(ADOEventReasonEnum.adRsnMoveNext, eventStatus, Me)
            OnWillChangeRecordset(ADOEventReasonEnum.adRsnMove, eventStatus, Me)
            ' Called before DataReader.Read is used.
            CheckPendingRead()
            Me.AtFirstRecord = False
            m_EOF = Not DataReader.Read()
            ' The counter is increased on every call, including the one that hits the end of the
            ' data. For example, with MaxRecords = 2, the third call takes the count to 3, which
            ' forces EOF.
            ReadRecordsCount += 1
            If Me.MaxRecords > 0 AndAlso ReadRecordsCount > Me.MaxRecords Then
                ' We intentionally raise an end of recordset condition
                ' when we reach MaxRecords.
                m_EOF = True
            End If
            Dim changeStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
            If Me.EOF Then
                ' Reaching the end reports errors-occurred in RecordsetChangeComplete, while
                ' MoveComplete below still receives the original status.
                changeStatus = ADOEventStatusEnum.adStatusErrorsOccurred
            End If
            OnRecordsetChangeComplete(ADOEventReasonEnum.adRsnMove, Nothing, changeStatus, Me)
            Dim endStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
            CheckEndOfRecordset(EOF, endStatus, ADOEventReasonEnum.adRsnMoveNext, False)
            OnMoveComplete(ADOEventReasonEnum.adRsnMoveNext, Nothing, eventStatus, Me)
        ElseIf ADOHelpers.IsServerCursor(Me) Then
            Dim reason As ADOEventReasonEnum = ADOEventReasonEnum.adRsnMoveNext
            Dim numRecords As Integer = 0
            Dim start As Integer = 0
            SqlServerCursorMove(reason, numRecords, start, True)
        Else
            ' All other cursor types support Bookmarks
            Dim row As Integer
            ' From BOF the first row is the target.
            If BOF Then
                row = 0
            ElseIf (Me.DataView.RowStateFilter And System.Data.DataViewRowState.Deleted) Then
                row = Me.RowIndex + 1
            Else
                ' If the view does not list deleted rows, a row being deleted or already deleted
                ' or detached drops out of it. The unchanged index then already points at the
                ' following row.
                If EditMode = ADOEditModeEnum.adEditDelete Then
                    row = RowIndex
                Else
                    Select Case CurrentDataViewRow.Row.RowState
                        Case DataRowState.Deleted, DataRowState.Detached
                            row = RowIndex
                        Case Else
                            row = Me.RowIndex + 1
                    End Select
                End If
            End If
            SetRowIndex(row, ADOEventReasonEnum.adRsnMoveNext)
        End If
    End Sub

    ''' <summary>
    ''' Valid only on cursors that can go backwards. From EOF it moves to the last row, and from BOF
    ''' it raises no-current-record.
    ''' </summary>
    Public Sub MovePrevious()
        ADOTrace.TraceMethod(Me)

        ADOHelpers.CheckIsOpen(Me)

        If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
            ' forward-only client-side cursors do not support MovePrevious
            ADOException.InvalidContext()
        ElseIf ADOHelpers.IsServerCursor(Me) Then
            Dim reason As ADOEventReasonEnum = ADOEventReasonEnum.adRsnMovePrevious
            Dim numRecords As Integer = 0
            Dim start As Integer = 0
            SqlServerCursorMove(reason, numRecords, start, True)
        Else
            ' All other cursor types support Bookmarks
            CheckEndOfRecordset(BOF, ADOEventStatusEnum.adStatusOK, ADOEventReasonEnum.adRsnMovePrevious, False)
            If BOF Then
                ADOException.NoCurrentRecord()
            ElseIf EOF Then
                SetRowIndex(Me.RecordCount - 1, ADOEventReasonEnum.adRsnMovePrevious)
            Else
                SetRowIndex(Me.RowIndex - 1, ADOEventReasonEnum.adRsnMovePrevious)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves numRecords rows from a starting point, which is the current row by default or a
    ''' bookmark or a bookmark constant. Forward-only cursors step forward with MoveNext and stop at
    ''' EOF. Server cursors turn the request into an absolute position. Other cursors add the offset
    ''' to the row index of the starting point.
    ''' </summary>
    Public Sub Move(numRecords As Integer,
        Optional start As Object = Nothing)

        start = ADOHelpers.GetRealValue(start)

        ADOTrace.TraceMethod(Me, numRecords, start)

        ADOHelpers.CheckIsOpen(Me)

        If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
            ' Forward-only cursors cannot move backwards or start from a bookmark.
            If numRecords < 0 Then ADOException.FetchingBackwardsNotSupported()
            If start IsNot Nothing Then ADOException.BookmarksNotSupported()
            Dim i As Integer
            Dim eventStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
            OnWillMove(ADOEventReasonEnum.adRsnMove, eventStatus, Me)
            ' A zero or negative count runs no iterations but still fires both move events.
            For i = 1 To numRecords
                MoveNext()
                If Me.EOF Then Exit For
            Next
            ' This event should fire every time
            OnMoveComplete(ADOEventReasonEnum.adRsnMove, Nothing, eventStatus, Me)
        ElseIf ADOHelpers.IsServerCursor(Me) Then
            ADOHelpers.CheckIsBookmarkable(Me)
            ' Translate the request into an absolute row number
            If start Is Nothing Then start = ADOBookmarkEnum.adBookmarkCurrent
            ' The absolute position counts from 1. For example, adBookmarkFirst with 2 gives 3;
            ' adBookmarkCurrent at position 5 with 3 gives 8; adBookmarkLast with RecordCount 10
            ' and -2 gives 8.
            Select Case CInt(start)
                Case ADOBookmarkEnum.adBookmarkFirst
                    ' Move x records from first record.
                    numRecords = numRecords + 1
                Case ADOBookmarkEnum.adBookmarkCurrent
                    ' Move x records from current record.
                    numRecords = Me.AbsolutePosition + numRecords
                Case ADOBookmarkEnum.adBookmarkLast
                    ' Move x records from last record.
                    numRecords = Me.RecordCount + numRecords
            End Select
            Dim reason As ADOEventReasonEnum = ADOEventReasonEnum.adRsnMove
            Dim start1 As Integer = 0
            ' The computed position is passed as the record count with a zero start.
            SqlServerCursorMove(reason, numRecords, start1, True)
        Else
            ' Converts the start into a row index, and the target index is that index plus the
            ' offset.
            Dim from As Integer = GetBookmarkValue(start, True, False)
            SetRowIndex(from + numRecords, ADOEventReasonEnum.adRsnMove)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Writes the recordset's data to a file or an ADOStream, using RecordsetSaveHelper in binary
    ''' or XML format. With no destination it overwrites the last loaded or saved file.
    ''' </summary>
    Public Sub Save(Optional destination As Object = Nothing,
        Optional persistFormat As ADOPersistFormatEnum = ADOPersistFormatEnum.adPersistADTG)

        destination = ADOHelpers.GetRealValue(destination)

        ADOTrace.TraceMethod(Me, destination, persistFormat)

        ADOHelpers.CheckIsOpen(Me)
        ADOHelpers.CheckEnumValue(Of ADOPersistFormatEnum)(persistFormat)

        If ADOHelpers.IsForwardOnlyReadOnly(Me) Then
            Throw New ArgumentException("The Save method can only be used " & _
                                        "with client-side cursors.")
        End If

        ' A destination is either a file name or an ADOStream. Anything else non-null raises a
        ' wrong-argument error.
        Dim filename As String = TryCast(destination, String)
        Dim targetStream As ADOStream = TryCast(destination, ADOStream)
        If targetStream Is Nothing Then
            If destination Is Nothing Then
                ' A recordset that was loaded from or saved to a stream has no file name to fall
                ' back on.
                destination = SavedDestination
                filename = TryCast(destination, String)
                If filename Is Nothing Then
                    ' rs was loaded from Stream object (no filename available)
                    ADOException.IncorrectFilenameSyntax()
                End If
                If Not File.Exists(filename) Then
                    ' Silent failure when recordset file was already deleted.
                    Exit Sub
                End If
            ElseIf filename IsNot Nothing Then
                ' An explicit file name must not already exist, so Save never overwrites a file
                ' that is named directly.
                filename = ADOHelpers.GetAbsolutePath(filename)
                If File.Exists(filename) Then
                    ADOException.FileAlreadyExists()
                End If
            Else
                ADOException.WrongArgument()
            End If
        ElseIf persistFormat <> ADOPersistFormatEnum.adPersistADTG Then
            ' Currently only binary format is supported for the Stream object...
            ADOException.UnsupportedMember("Only binary format is supported " & _
                                           "when saving to a Stream object")
        End If

        Dim useXMLFormat As Boolean = persistFormat = ADOPersistFormatEnum.adPersistXML

        Dim table As DataTable = Me.DataTable
        ' A server cursor does not hold the data locally, so the active command is run again and a
        ' full table is loaded from it.
        If ADOHelpers.IsServerCursor(Me) Then
            ' Read the contents directly from the command
            Using st As DbDataReader = GetActiveCommand().ExecuteReader()
                table = New DataTable()
                table.Load(st)
            End Using
        End If

        ' Gives the table a name when it has none.
        If String.IsNullOrEmpty(table.TableName) Then
            ' A table is indentified by its TableName property.
            table.TableName = "TempTable"
        End If

        Dim saveHelper As New RecordsetSaveHelper
        saveHelper.FromRecordset(Me, table)

        Dim _stream As Stream = Nothing
        Try
            ' An ADOStream target is opened first if needed, and its underlying .NET stream is
            ' written directly.
            If targetStream IsNot Nothing Then
                If targetStream.State = ADOObjectStateEnum.adStateClosed Then
                    targetStream.Open(Nothing, ADOConnectModeEnum.adModeUnknown, ADOStreamOpenOptionsEnum.adOpenStreamUnspecified, Nothing, Nothing)
                End If
                _stream = targetStream.Stream
            Else
                _stream = New FileStream(filename, FileMode.Create)
            End If
            If useXMLFormat Then
                saveHelper.SerializeToXML(_stream)
            Else
                saveHelper.SerializeToBinary(_stream)
            End If
        Catch ex As Exception
            Throw
        Finally
            ' File streams are closed here. ADOStream targets stay open and are rewound so the
            ' caller can read or save them straight away.
            If filename IsNot Nothing Then
                If _stream IsNot Nothing Then _stream.Close()
            Else
                ' We must reposition the stream to the beginning
                targetStream.Position = 0
            End If
        End Try

        ' Remembers the destination so a later argument-less Save writes to the same file.
        SavedDestination = destination

        ' Unlock any previous edit
        SetRowIndex(0, 0)

    End Sub

#Region "GetRows"

    ''' <summary>
    ''' Returns a two-dimensional array indexed (column, row), built from the current row onward
    ''' until EOF or until rows records have been read. A value of -1 means all remaining rows. The
    ''' cursor is left after the last row read, at EOF if every row was taken.
    ''' </summary>
    Public Function GetRows(Optional rows As Integer = -1,
        Optional start As Object = Nothing,
        Optional fields As Object = Nothing) As Object(,)

        start = ADOHelpers.GetRealValue(start)
        fields = ADOHelpers.GetRealValue(fields)

        ADOTrace.TraceMethod(Me, rows, start, fields)

        ADOHelpers.CheckIsOpen(Me)
        If rows < -1 Then ADOException.InvalidContext()
        If rows = -1 Then rows = Integer.MaxValue

        ' A start of 0 or adBookmarkCurrent begins at the current row. 1 or adBookmarkFirst
        ' rewinds first. 2 or adBookmarkLast moves to the last row and then one step further. Any
        ' other value is used as a bookmark.
        If start IsNot Nothing AndAlso Not start.Equals(0) _
            AndAlso Not start.Equals(ADOBookmarkEnum.adBookmarkCurrent) Then
            If start.Equals(1) OrElse start.Equals(ADOBookmarkEnum.adBookmarkFirst) Then
                MoveFirst()
            ElseIf start.Equals(2) OrElse start.Equals(ADOBookmarkEnum.adBookmarkLast) Then
                MoveLast()
                MoveNext()
            Else
                Me.Bookmark = ADOHelpers.ToVB6VariantType(start)
            End If
        End If

        CheckRecordIsNotDeleted()

        ' Resolves the requested field names or indexes into column indexes, in the requested
        ' order.
        Dim indexes() As Integer = Me.Fields.GetFieldIndexes(fields, True)
        Dim list As List(Of Object()) = New List(Of Object())()

        ' Now fills a List(Of Object()) object with data
        ' columns in the array's first dimension, rows in the second dimension
        While Not Me.EOF AndAlso list.Count < rows
            ' Ignore row pending deletions.
            If EditMode <> ADOEditModeEnum.adEditDelete Then
                Dim row = GetCurrentRowFields(indexes)
                list.Add(row)
            End If
            MoveNext()
        End While

        ' Now create the result array
        Dim cols As Integer = indexes.Length - 1
        ' For example, 3 fields and 2 rows give result(2, 1). No rows gives a second dimension of
        ' length 0.
        Dim result(cols, list.Count - 1) As Object

        ' Use ADO convention for empty or Null values
        Dim rowcount As Integer = 0
        For Each row As Object() In list
            For col As Integer = 0 To cols
                ' Each value is converted to its VB6 variant form as it is copied into the array.
                result(col, rowcount) = ADOHelpers.ToVB6VariantType(row(col))
            Next
            rowcount += 1
        Next

        Return result

    End Function

    ''' <summary>
    ''' Concatenates the field values from the current row onward as delimited text. Only
    ''' adClipString is accepted, and the cursor advances as rows are written. For example, fields
    ''' "A" and Null with the default delimiters and nullExpr give "A" &amp; vbTab &amp; vbCr.
    ''' </summary>
    Public Function GetString(
        Optional stringFormat As ADOStringFormatEnum = ADOStringFormatEnum.adClipString,
        Optional numRows As Integer = -1,
        Optional columnDelimeter As String = vbTab,
        Optional rowDelimeter As String = vbCr,
        Optional nullExpr As String = "") As String

        ADOTrace.TraceMethod(Me, stringFormat, numRows, columnDelimeter, rowDelimeter, nullExpr)

        ADOHelpers.CheckIsOpen(Me)
        CheckRecordIsNotDeleted()

        ' -1 means all remaining rows, and anything lower is rejected.
        If numRows < -1 Then ADOException.InvalidContext()
        If numRows = -1 Then numRows = Integer.MaxValue

        If stringFormat <> ADOStringFormatEnum.adClipString Then
            ADOException.WrongArgument()
        End If

        Dim result As New StringBuilder()
        Dim rowcount As Integer = 0
        While Not Me.EOF AndAlso rowcount < numRows
            Dim s As String = ""
            For Each field As ADOField In Me.Fields
                ' The delimiter is appended before every field except the first, because s is
                ' still empty on the first pass.
                result.Append(s)
                s = columnDelimeter
                Dim value As Object = field.Value
                ' Nothing and VB6-style Null values are both written as nullExpr.
                If value Is Nothing OrElse VB6VariantMethods.IsNull6(value) Then
                    result.Append(nullExpr)
                Else
                    result.Append(value)
                End If
            Next
            ' Every row, including the last, ends with the row delimiter.
            result.Append(rowDelimeter)
            MoveNext()
            rowcount += 1
        End While

        Return result.ToString

    End Function

#End Region

End Class
