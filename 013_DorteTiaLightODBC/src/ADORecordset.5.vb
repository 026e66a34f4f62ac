Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports System.Data.Odbc

Partial Public Class ADORecordset
    Inherits ADOElementBase

#Region "Internal variables"

    ''' <summary>
    ''' Requery reads it as: index 0 the source, 1 the connection, 2 the cursor type, 3 the lock
    ''' type. When it is Nothing, Requery throws.
    ''' </summary>
    Private OpenArguments As Object()                                ' Non null for recordset opened via Open method

#End Region

    '  Events
#Region "3 - Event handlers"

    ''' <summary>
    ''' e.Status is passed to a ByRef parameter, so VB copies any status the shared handler sets
    ''' back into the event args.
    ''' </summary>
    Private Sub OdbcDataAdapter_RowUpdated(ByVal sender As Object, ByVal e As OdbcRowUpdatedEventArgs)
        DataAdapter_RowUpdated(e.Status, e.Row, e.Command, e.RecordsAffected, e.Errors)
    End Sub

    ''' <summary>
    ''' Runs before each row is sent to the database. Setting status to SkipCurrentRow leaves the
    ''' row unsent. Otherwise the command text may be rewritten in place before it runs.
    ''' </summary>
    Private Sub DataAdapter_RowUpdating(ByRef status As UpdateStatus, row As DataRow, ByVal cmd As DbCommand)
        ' If only current record must be resync'ed, only update it
        If AffectRecords = ADOAffectEnum.adAffectCurrent AndAlso Not CurrentDataViewRow.Row Is row Then
            status = UpdateStatus.SkipCurrentRow
            Exit Sub
        End If
        ' If affecting group and the record is not in the related view, skip it
        If AffectRecords = ADOAffectEnum.adAffectGroup AndAlso FindDataRow(DataView, row) < 0 Then
            status = UpdateStatus.SkipCurrentRow
            Exit Sub
        End If

        ' Cannot insert a record because it will be empty
        If row.RowState = DataRowState.Added AndAlso DataRowIsEmpty(row, cmd) Then

            ' The row is skipped whenever the command-based check reports it empty. The error text
            ' is attached only when the check made without a command also reports it empty.
            If DataRowIsEmpty(row, Nothing) Then
                ' Mark rows that hold no values at all
                row.RowError = "Empty row cannot be inserted. Row must have at least one column value set."
            End If
            status = UpdateStatus.SkipCurrentRow
            Exit Sub
        End If

        ' Cannot delete from tables without a key
        If row.RowState = DataRowState.Deleted AndAlso Not CanDeleteFromThisTable Then
            status = UpdateStatus.SkipCurrentRow
            Exit Sub
        End If

        ' With adCriteriaUpdCols, neutralize the WHERE conditions on unchanged columns
        If UpdCriteria = ADOADCPROP_UPDATECRITERIA_ENUM.adCriteriaUpdCols Then
            ' Added rows are not touched, because an INSERT has no WHERE conditions to neutralize.
            If row.RowState = DataRowState.Modified OrElse row.RowState = DataRowState.Deleted Then

                ' Collect non-key columns whose value hasn't changed, or all of them if the row is deleted
                Dim columnList As New List(Of String)
                For Each field As ADOField In Fields
                    If Not field.IsKeyField Then
                        ' OrElse short-circuits, so a deleted row never has its current version
                        ' read, which DataRow does not allow after deletion. Equals(Object,
                        ' Object) compares boxed values and DBNull without throwing.
                        If row.RowState = DataRowState.Deleted OrElse Equals(row(field.Name), row(field.Name, DataRowVersion.Original)) Then
                            columnList.Add(field.Name)
                        End If
                    End If
                Next
                ' Column names are regex-escaped so that characters like "." or "$" in a name
                ' match literally.
                Dim colList As String = String.Join("|", columnList.ConvertAll(Function(n) Regex.Escape(n)).ToArray)
                ' The pattern matches a parenthesized "[Col] = ?" or "[Col] = @name". The
                ' lookarounds keep the parentheses outside the match.
                Dim pattern As String = "(?<=\()\[(" & colList & ")\]\s*=\s*(\?|@\w+)(?=\))"
                ' $0 keeps the original condition, so the placeholder count and order stay the
                ' same for the command's parameters. For example, with Name unchanged, "WHERE
                ' ([Id] = ?) AND ([Name] = ?)" becomes "WHERE ([Id] = ?) AND (1 = 1 OR [Name] =
                ' ?)".
                Dim newText As String = Regex.Replace(cmd.CommandText, pattern, "1 = 1 OR $0", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                cmd.CommandText = newText
            End If

        End If

        ' Clear errors
        If row.HasErrors Then
            row.ClearErrors()
        End If

    End Sub


    ''' <summary>
    ''' Runs after each row is sent. On a database error, the connection's Errors collection is
    ''' filled and the identity refresh is skipped.
    ''' </summary>
    Private Sub DataAdapter_RowUpdated(ByRef status As UpdateStatus, ByVal row As DataRow, ByVal cmd As DbCommand, ByVal recordsAffected As Integer, ByVal errors As Exception)
        ' Treat errors coming from the database
        If Not errors Is Nothing AndAlso TypeOf errors Is DbException Then
            ' Synche errors collection
            ActiveADOConnection.Errors.FillFromDBException(errors)
            Exit Sub
        End If
        ' Treat AutoIncrement fields
        If Not AutoIncreResyncCommand Is Nothing AndAlso row.RowState = DataRowState.Added Then
            Dim col As DataColumn = row.Table.Columns(AutoIncrementFieldName)
            ' The column's ReadOnly flag is lifted only while the generated value is written, then
            ' restored to what it was.
            Dim readOnly_ As Boolean = col.ReadOnly
            col.ReadOnly = False
            Dim newValue = AutoIncreResyncCommand.ExecuteScalar
            ' Identity value may be returned as a wider type, store it as a 32-bit Int
            If Not ADOHelpers.IsDBNull(newValue) Then
                ' CInt throws OverflowException if the returned identity does not fit in a 32-bit
                ' integer.
                row(col) = CInt(newValue)
            Else
                row(col) = DBNull.Value
            End If
            col.ReadOnly = readOnly_
        End If
    End Sub

#End Region

    ' Methods


#Region "3 - Requery, Resync and Seek methods"


    ''' <summary>
    ''' Re-opens the recordset from the arguments saved in OpenArguments, passing options through to
    ''' Open.
    ''' </summary>
    Public Sub Requery(Optional ByVal options As Integer = -1)
        ADOTrace.TraceMethod(Me, options)
        If OpenArguments Is Nothing Then
            Throw New InvalidOperationException("Requery is only supported on a recordset opened with the Open method.")
        End If
        ' Fire will move because recordset will be out of synch
        Dim tmp As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
        ' If a WillMove handler cancels, an exception is thrown here, before Close, so the
        ' recordset stays open with its current data.
        OnWillMove(ADOEventReasonEnum.adRsnRequery, tmp, Me)
        OnMoveComplete(ADOEventReasonEnum.adRsnRequery, Nothing, tmp, Me)
        ' Close current recordset
        Close()
        ' re-open with same parameters
        Dim src = OpenArguments(0)
        Dim cnc = OpenArguments(1)
        Dim curtype = CType(OpenArguments(2), ADOCursorTypeEnum)
        Dim locktype = CType(OpenArguments(3), ADOLockTypeEnum)
        Open(src, cnc, curtype, locktype, options)
    End Sub


    ''' <summary>
    ''' Re-reads key-matched rows from the database. With adResyncUnderlyingValues, the results go
    ''' into a copy held in ResyncTable, so the visible values are left unchanged. Otherwise
    ''' DataTable itself is overwritten.
    ''' </summary>
    Public Sub Resync(Optional ByVal affectRecords As ADOAffectEnum = ADOAffectEnum.adAffectAll,
                    Optional ByVal resyncValues As ADOResyncEnum = ADOResyncEnum.adResyncAllValues)
        ADOTrace.TraceMethod(Me, affectRecords, resyncValues)
        If affectRecords = ADOAffectEnum.adAffectGroup Then
            Dim count As Integer = RecordCount
        End If
        ' Check connection
        Dim cnc As ADOConnection = ActiveADOConnection
        If Not cnc Is Nothing Then cnc.IsOpen()
        ' All resync commands reuse the same command and parameter
        Dim table As DataTable
        If resyncValues = ADOResyncEnum.adResyncUnderlyingValues Then
            ResyncTable = DataTable.Copy()
            table = ResyncTable
        Else
            ResyncTable = Nothing
            table = DataTable
        End If

        ' The command joins the connection's transaction before any fill runs.
        Dim cmd As New ADOCommand(LibraryKind)
        cmd.ActiveConnection = cnc
        cmd.EnsureTransaction()
        Dim command As DbCommand = cmd.Command
        Dim columns As New List(Of DataColumn)
        ' Use CustomResyncCommand if assigned...
        Dim cmdText As String = ResyncCommand
        ' ...else build resync command and add parameters
        If String.IsNullOrEmpty(cmdText) Then
            ' Source must be a SELECT statement
            If Not SourceSql.TrimStart.ToLower.StartsWith("select ") Then
                ADOException.RequiresSelectStatement()
            End If
            ' Recordset RecordSource is an SQL statement, must discover base table

            cmdText = ADOHelpers.GetStrictSelectText(SourceSql)
            For Each field As ADOField In Fields.KeyFields
                ' The first key column gets WHERE and each later one gets AND, because the
                ' parameter count grows each time round the loop. For SqlClient with keys OrderId
                ' and LineNo this gives "... WHERE OrderId=@p1 AND LineNo=@p2".
                cmdText &= CStr(IIf(command.Parameters.Count = 0, " WHERE ", " AND ")) & field.Name & "="
                Dim param As DbParameter = command.CreateParameter
                Select Case LibraryKind
                    Case ADOLibraryKind.OleDb
                        param.ParameterName = "Param" & (command.Parameters.Count + 1).ToString
                        cmdText &= "?"
                    Case ADOLibraryKind.SqlClient
                        param.ParameterName = "@p" & (command.Parameters.Count + 1).ToString
                        cmdText &= param.ParameterName
                    ' ODBC uses positional "?" markers, so the parameter keeps no explicit name
                    ' and only its order matters.
                    Case ADOLibraryKind.Odbc
                        cmdText &= "?"
                    Case ADOLibraryKind.OracleClient
                End Select

                ' SourceColumn is what ResyncRow later uses to copy each row's key value into the
                ' parameter.
                param.SourceColumn = field.Name
                param.DbType = ADOHelpers.FromAdoFieldType(field.Type)
                command.Parameters.Add(param)
                columns.Add(table.Columns(field.Name))
            Next
        Else
            ' Use custom ResyncTable: Instrument parameter
            Dim keyFields = Fields.KeyFields
            If keyFields.Count <> 1 Then
                Throw New SyntaxErrorException("Custom Resync command is only valid when one single key column is present.")
            End If
            Dim i As Integer = cmdText.IndexOf("?")
            ' This check rejects text with no "?", with "?" as the very first character, or with
            ' more than one "?". For example, "SELECT * FROM T WHERE Id=?" passes.
            If i <= 0 OrElse cmdText.LastIndexOf("?") <> i Then
                Throw New SyntaxErrorException("Custom Resync command must include one single ? placeholder")
            End If
            Dim field = keyFields(0)
            Dim param As DbParameter = command.CreateParameter
            Select Case LibraryKind
                Case ADOLibraryKind.OleDb
                    param.ParameterName = "Param1"
                    ' cmdText already contains ?
                Case ADOLibraryKind.SqlClient
                    param.ParameterName = "@p1"
                    ' Under SqlClient, the positional marker is swapped for the named parameter,
                    ' so "Id=?" becomes "Id=@p1".
                    cmdText = cmdText.Replace("?", param.ParameterName)
                Case ADOLibraryKind.Odbc
                    ' cmdText already contains ?
                Case ADOLibraryKind.OracleClient
            End Select
            param.SourceColumn = field.Name
            param.DbType = ADOHelpers.FromAdoFieldType(field.Type)
            command.Parameters.Add(param)
            columns.Add(table.Columns(field.Name))
        End If

        command.CommandText = cmdText
        Dim da As DbDataAdapter = ADOHelpers.CreateDataAdapter(cmd)
        ' OverwriteChanges replaces both the current and original values of the matched rows, so
        ' they end up Unchanged.
        da.FillLoadOption = LoadOption.OverwriteChanges
        ' Add primary key to DataTable (clear it just before returning), otherwise Find fails
        Dim OldKey = DataTable.PrimaryKey
        Try
            ' With a primary key in place, Fill merges each fetched row into the existing row with
            ' the same key instead of appending a new one.
            table.PrimaryKey = columns.ToArray
            Select Case affectRecords
                Case ADOAffectEnum.adAffectCurrent
                    ' Resync only current row
                    ResyncRow(command, da, CurrentCursorRow, table)
                Case ADOAffectEnum.adAffectGroup
                    ' Resync only visible rows
                    For i As Integer = 0 To DataView.Count - 1
                        ResyncRow(command, da, DataView(i).Row, table)
                    Next
                Case ADOAffectEnum.adAffectAll, ADOAffectEnum.adAffectAllChapters
                    ' Resync every row
                    For Each row As DataRow In DataTable.Rows
                        ResyncRow(command, da, row, table)
                    Next
            End Select
        Finally
            ' Restore original DataTable.PrimaryKey
            DataTable.PrimaryKey = OldKey
            da.Dispose()
            command.Dispose()
        End Try
        ' After the refill, the cursor is moved back to the first row and the resynch reason is
        ' reported.
        SetRowIndex(0, ADOEventReasonEnum.adRsnResynch)
    End Sub

    ''' <summary>
    ''' Loads one row's key values into the command's parameters and fills dt with the matching
    ''' database row.
    ''' </summary>
    Private Sub ResyncRow(cmd As DbCommand, da As DbDataAdapter, row As DataRow, dt As DataTable)
        If row.RowState = DataRowState.Deleted Then
            ' Skip deleted rows because they cannot be resync'ed
            Exit Sub
        End If
        For Each param As DbParameter In cmd.Parameters
            ' Each parameter takes the current value of the column named by its SourceColumn.
            param.Value = row(param.SourceColumn)
        Next
        da.Fill(dt)
    End Sub

#End Region

#Region " -- 0 - Obsolete properties not supported"

    <Obsolete("The MarshalOptions property isn't supported. This replacement property always returns 0-adMarshalAll. Assigning a nonzero value to it throws an exception.")>
    Public Property MarshalOptions As ADOMarshalOptionsEnum
        Get
            ' Reading the property still requires an open recordset, even though the value is
            ' fixed.
            CheckIsOpen()
            Return ADOMarshalOptionsEnum.adMarshalAll
        End Get
        Set(value As ADOMarshalOptionsEnum)
            CheckIsOpen()
            ' Only adMarshalAll (0) is accepted. Any other value raises the unsupported-member
            ' error.
            If value <> 0 Then
                ADOHelpers.RaiseUnsupportedMember(Me, "The MarshalOptions property isn't supported. This replacement property always returns 0-adMarshalAll. Assigning a nonzero value to it throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The Index property isn't supported. This replacement property always returns an empty string. Assigning it a non-empty string throws an exception.")>
    Public Property Index As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
            ' Nothing and "" are both accepted as no-ops.
            If Not String.IsNullOrEmpty(Value) Then
                ADOHelpers.RaiseUnsupportedMember(Me, "The Index property isn't supported. This replacement property always returns an empty string. Assigning it a non-empty string throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The StayInSync property isn't supported. This replacement property always returns True. Assigning it a False value throws an exception.")>
    Public Property StayInSync As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            If Value = False Then
                ADOHelpers.RaiseUnsupportedMember(Me, "The StayInSync property isn't supported. This replacement property always returns True. Assigning it a False value throws an exception.")
            End If
        End Set
    End Property

#End Region

#Region " -- -- Obsolete methods not supported"

    <Obsolete("The Seek method isn't supported. Calls to this method throw a runtime exception.")>
    Public Sub Seek(ByVal keyValues As Object, Optional ByVal seekOption As ADOSeekEnum = ADOSeekEnum.adSeekFirstEQ)
        ' The key values are unwrapped before tracing, and the call then always fails.
        keyValues = ADOHelpers.GetRealValue(keyValues)
        ADOTrace.TraceMethod(Me, keyValues, seekOption)
        ADOHelpers.RaiseUnsupportedMember(Me, "The Seek method isn't supported. Calls to this method throw a runtime exception.")
    End Sub

#End Region

#Region " - - - 2.8 - Recordset events - - - "


#Region " - - 2.8 - FetchComplete event"

    Protected Sub OnFetchComplete(ByVal pError As ADOError, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        ' The event is not raised when the caller passes adStatusUnwantedEvent.
        If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub
        RaiseEvent FetchComplete(pError, adStatus, pRecordset)
    End Sub

#End Region

#Region " - - 2.8 - FetchProgress event"

    ' The ADORecordset object never raises the FetchProgress event.
    <Obsolete("The ADORecordset object never raises the FetchProgress event.")>
    Public Event FetchProgress As FetchProgressEventHandler

#End Region

#Region " - - 2.8 - EndOfRecordset event"

    ''' <summary>
    ''' Returns True immediately when condition is False, so callers can go ahead. When it is True,
    ''' handlers may set fMoreData to report that more rows are available. With throwIfError set, a
    ''' False result raises NoCurrentRecord instead of returning.
    ''' </summary>
    Protected Function CheckEndOfRecordset(ByVal condition As Boolean, ByRef adStatus As ADOEventStatusEnum, Optional reason As ADOEventReasonEnum = 0, Optional throwIfError As Boolean = False) As Boolean
        ' Execute only if a boolean condition is True
        If Not condition Then Return True
        ' fMoreData stays False unless a handler sets it
        Dim fMoreData As Boolean = False
        ' adStatusUnwantedEvent suppresses the event, which leaves fMoreData False.
        If adStatus <> ADOEventStatusEnum.adStatusUnwantedEvent Then
            RaiseEvent EndOfRecordset(fMoreData, adStatus, Me)
        End If
        ' Typical processing for most members (throw if End of File and false returned by the event)
        If Not fMoreData AndAlso throwIfError Then
            ADOException.NoCurrentRecord()
        End If
        Return fMoreData
    End Function

#End Region

#End Region

#Region " - - - 2.8 - Recordset Move events"

    ' Raised when the recordset moves. These events are NOT fired when field or record values are modified.

    Protected Sub OnWillMove(ByVal adReason As ADOEventReasonEnum, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        ' No events if no reason is given
        If adReason = 0 Then Exit Sub
        RaiseEvent WillMove(adReason, adStatus, pRecordset)
        ' On cancel, the caller's ByRef status ends as adStatusErrorsOccurred. MoveComplete
        ' receives the canceled error before the exception is thrown.
        If adStatus = ADOEventStatusEnum.adStatusCancel Then
            adStatus = ADOEventStatusEnum.adStatusErrorsOccurred
            ' Fire MoveComplete with error
            OnMoveComplete(adReason, ADOException.CreateCanceledError(), adStatus, pRecordset)
            ' Then raise exception
            ADOException.CanceledByUser()
        End If
    End Sub

    ''' <summary>
    ''' A zero reason suppresses this event, just as it does for WillMove.
    ''' </summary>
    Protected Sub OnMoveComplete(ByVal adReason As ADOEventReasonEnum, ByVal pError As ADOError, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        ' No events if no reason is given
        If adReason = 0 Then Exit Sub
        RaiseEvent MoveComplete(adReason, pError, adStatus, pRecordset)
    End Sub

#End Region

#Region " - - - 2.8 - Field Change Events"

    ''' <summary>
    ''' Unlike the move events, these change events have no zero-reason guard and always fire.
    ''' </summary>
    Protected Sub OnWillChangeField(ByVal cFields As Integer, ByVal fields As Object, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        RaiseEvent WillChangeField(cFields, fields, adStatus, pRecordset)
        ' A cancel is turned into ErrorsOccurred, reported through FieldChangeComplete, and then
        ' thrown as an operation-canceled exception.
        If adStatus = ADOEventStatusEnum.adStatusCancel Then
            adStatus = ADOEventStatusEnum.adStatusErrorsOccurred
            ' Fire FieldChangeComplete with error
            OnFieldChangeComplete(cFields, fields, ADOException.CreateOperationWasCanceledError(), adStatus, pRecordset)
            ' Then raise exception
            ADOException.OperationWasCanceled()
        End If
    End Sub

    Protected Sub OnFieldChangeComplete(ByVal cFields As Integer, ByVal fields As Object, ByVal pError As ADOError, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        RaiseEvent FieldChangeComplete(cFields, fields, pError, adStatus, pRecordset)
    End Sub

#End Region

#Region " - - - 2.8 - Record Change Events"

    Protected Sub OnWillChangeRecord(ByVal adReason As ADOEventReasonEnum, ByVal cRecords As Integer, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        RaiseEvent WillChangeRecord(adReason, cRecords, adStatus, pRecordset)
        ' Same cancel rule as the field events, but RecordChangeComplete also receives the reason
        ' and record count.
        If adStatus = ADOEventStatusEnum.adStatusCancel Then
            adStatus = ADOEventStatusEnum.adStatusErrorsOccurred
            ' Fire RecordChangeComplete with error
            OnRecordChangeComplete(adReason, cRecords, ADOException.CreateOperationWasCanceledError(), adStatus, pRecordset)
            ' Then raise exception
            ADOException.OperationWasCanceled()
        End If
    End Sub


    ''' <summary>
    ''' Raised both on normal completion and, with an error, from a canceled WillChangeRecord.
    ''' </summary>
    Protected Sub OnRecordChangeComplete(ByVal adReason As ADOEventReasonEnum, ByVal cRecords As Integer, ByVal pError As ADOError, ByRef adStatus As ADOEventStatusEnum, ByVal pRecordset As ADORecordset)
        RaiseEvent RecordChangeComplete(adReason, cRecords, pError, adStatus, pRecordset)
    End Sub

#End Region

End Class
