Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Data
Imports System.Data.Common
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library
Imports System.Runtime.CompilerServices

Partial Public Class ADORecordset
    Inherits ADOElementBase

#Region "Methods: CompareBookmarks, Clone"

    Public Function CompareBookmarks(bookmark1 As Object, bookmark2 As Object) As ADOCompareEnum
        CheckIsBookmarkable()
        bookmark1 = ADOHelpers.GetRealValue(bookmark1)
        bookmark2 = ADOHelpers.GetRealValue(bookmark2)
        ADOTrace.TraceMethod(Me, bookmark1, bookmark2)

        Dim result As ADOCompareEnum
        Dim row1 As Integer = GetBookmarkValue(bookmark1, True, False)
        Dim row2 As Integer = GetBookmarkValue(bookmark2, True, False)
        If row1 = row2 Then
            result = ADOCompareEnum.adCompareEqual
        ElseIf IsServerCursor() Then
            result = ADOCompareEnum.adCompareNotEqual
        ElseIf row1 > row2 Then
            result = ADOCompareEnum.adCompareGreaterThan
        Else
            result = ADOCompareEnum.adCompareLessThan
        End If
        Return result
    End Function

    Public Function Clone(Optional lockType As Integer = -1) As ADORecordset
        ADOTrace.TraceMethod(Me, lockType)
        CheckIsBookmarkable()

        If lockType = -1 Then
            lockType = Me.LockType
        Else
            ADOHelpers.CheckEnumValue(CType(lockType, ADOLockTypeEnum))
        End If

        Dim clonedRs As ADORecordset = DirectCast(MemberwiseClone(), ADORecordset)
        ' New data view based on the same data table
        clonedRs.m_DataView = New DataView(DataTable)
        clonedRs.m_LockType = CType(lockType, ADOLockTypeEnum)
        clonedRs.SetRowIndex(0, 0)
        clonedRs.Filter = 0
        clonedRs.Sort = ""
        clonedRs.m_Fields = Nothing

        'now add a new collection of properties
        clonedRs.m_Properties = New ADOProperties(clonedRs, True)

        'transfer the properties to the new recordset.
        For Each p As ADOProperty In Properties
            clonedRs.Properties.Add(p.Name, p.Type, p.Attributes, p.Value)
        Next p

        If Me.IsServerCursor() Then
            clonedRs.CreateFromServerCursor()
        End If

        'reset internal values
        clonedRs.ActiveCommandIsTemporary = False
        clonedRs.ActiveConnectionSetToNothing = False
        clonedRs.BufferPositions = Nothing
        clonedRs.EditInProgress = False
        clonedRs.IgnoreMoveEvents = False
        clonedRs.SavedDestination = Nothing

        clonedRs.WillMoveEvent = Nothing
        clonedRs.MoveCompleteEvent = Nothing
        clonedRs.WillChangeFieldEvent = Nothing
        clonedRs.FieldChangeCompleteEvent = Nothing
        clonedRs.WillChangeRecordEvent = Nothing
        clonedRs.RecordChangeCompleteEvent = Nothing
        clonedRs.FetchCompleteEvent = Nothing
        clonedRs.FetchProgressEvent = Nothing
        clonedRs.EndOfRecordsetEvent = Nothing

        'create a schema table for standalone recordsets
        If Me.Standalone Then
            clonedRs.SchemaTable = Me.GetSchemaTable(Nothing, Nothing)
        End If

        If Me.m_ActiveCommand IsNot Nothing Then
            clonedRs.m_DataAdapter = ADOHelpers.CreateDataAdapter(clonedRs.m_ActiveCommand)
        End If

        If clonedRs.m_ActiveConnection IsNot Nothing Then
            m_ActiveConnection.AddChildRecordset(clonedRs)
        End If

        Return clonedRs
    End Function
#End Region

#Region "Method: Find, FindDataRow"

    Public Sub Find(criteria As String, Optional skipRecords As Integer = 0, _
                  Optional searchDirection As ADOSearchDirectionEnum = ADOSearchDirectionEnum.adSearchForward, _
                  Optional start As Object = Nothing)

        start = ADOHelpers.GetRealValue(start)
        ADOTrace.TraceMethod(Me, criteria, skipRecords, searchDirection, start)
        Dim eventStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK

        If IsForwardOnlyReadOnly() Then
            ADOException.NoBackwardScrolling()
        End If
        If IsServerCursor() Then ADOException.UnsupportedServerSideFeature()
        If String.IsNullOrEmpty(criteria) Then ADOException.WrongArgument()

        ADOHelpers.CheckEnumValue(searchDirection)

        'If we are looking backward then we need to flip skipRecords to 
        'a negative value so the search will go in the right direction
        If searchDirection = ADOSearchDirectionEnum.adSearchBackward Then
            skipRecords = -skipRecords
        End If

        'use a temporary view
        Dim findView As New DataView(DataTable, criteria, Sort, DataViewRowState.CurrentRows)

        'set the pointer to the original point
        Dim position As Integer = Me.RowIndex

        If start IsNot Nothing Then
            'user wants to start from the specified bookmark
            position = GetBookmarkValue(start, True, False)
        End If

        'add the size of the SkipRecords to the position
        position += skipRecords

        'now set the position to the current bookmark
        SetRowIndex(position, 0)

        Do Until BOF OrElse EOF
            If FindDataRow(findView, CurrentDataViewRow.Row) >= 0 Then Exit Do

            'we didn't find the record so try the next one
            If searchDirection = ADOSearchDirectionEnum.adSearchForward Then
                SetRowIndex(RowIndex + 1, 0)
            Else
                SetRowIndex(RowIndex - 1, 0)
            End If
        Loop

        'fire the moved event
        OnMoveComplete(ADOEventReasonEnum.adRsnMove, Nothing, eventStatus, Me)

        CheckEndOfRecordset(EOF, ADOEventStatusEnum.adStatusOK, 0, False)

        If eventStatus <> ADOEventStatusEnum.adStatusUnwantedEvent Then
            OnMoveComplete(ADOEventReasonEnum.adRsnMoveLast, Nothing, eventStatus, Me)
        End If

        findView.Dispose()
    End Sub

    'This function returns the index (in the DataView) from a given DataRow
    '(returns -1 if the row is not found)
    Private Function FindDataRow(view As DataView, row As DataRow) As Integer
        'is the cached value OK?
        If m_RowIndex >= 0 AndAlso m_RowIndex < view.Count AndAlso
           view(m_RowIndex).Row Is row Then
            Return m_RowIndex
        End If

        'no, we need to walk over the list to find the correct value
        For i As Integer = 0 To view.Count - 1
            If view(i).Row Is row Then
                Return i
            End If
        Next

        'the row was not found
        Return -1
    End Function

    'Same as FindDataRow (above), it also returns the DataRowView
    'Showing all rows, possibly not restricted to current view 
    Private Function FindDataRow(view As DataView, row As DataRow, ByRef dataViewRow As DataRowView) As Integer
        Dim index As Integer = FindDataRow(view, row)
        If index >= 0 Then
            dataViewRow = view(index)
            Return index
        Else
            'here we need to disable the filter
            Dim savedFilter As String = view.RowFilter
            Dim savedRowState As DataViewRowState = view.RowStateFilter

            view.RowFilter = ""
            view.RowStateFilter = DataViewRowState.CurrentRows Or DataViewRowState.Deleted

            index = FindDataRow(view, row)
            If (index >= 0) Then
                dataViewRow = Me.DataView(index)
            End If

            Me.DataView.RowFilter = savedFilter
            Me.DataView.RowStateFilter = savedRowState

            'Not found
            Return -1
        End If
    End Function

#End Region

#Region "Method: Supports, Adds, Deletes, etc"

    Public Function Supports(cursorOptions As ADOCursorOptionEnum) As Boolean
        ADOTrace.TraceMethod(Me, cursorOptions)

        Dim availableOptions As Integer
        If IsForwardOnlyCursor() Then
            availableOptions = ADOCursorOptionEnum.adFind Or ADOCursorOptionEnum.adNotify 'forward only
        ElseIf IsKeysetCursor() Then
            availableOptions = ADOCursorOptionEnum.adFind Or ADOCursorOptionEnum.adNotify Or ADOCursorOptionEnum.adResync Or _
                ADOCursorOptionEnum.adApproxPosition Or ADOCursorOptionEnum.adBookmark Or ADOCursorOptionEnum.adMovePrevious Or _
                ADOCursorOptionEnum.adHoldRecords 'keyset or ServerCursor = KeysetCursor
            If LockType <> ADOLockTypeEnum.adLockReadOnly Then
                availableOptions = availableOptions Or ADOCursorOptionEnum.adAddNew Or ADOCursorOptionEnum.adDelete Or _
                    ADOCursorOptionEnum.adUpdate Or ADOCursorOptionEnum.adUpdateBatch
            End If
            availableOptions = availableOptions And Not ADOCursorOptionEnum.adResync 'because of keyset
        ElseIf CursorType = ADOCursorTypeEnum.adOpenDynamic AndAlso CursorLocation = ADOCursorLocationEnum.adUseServer Then
            availableOptions = ADOCursorOptionEnum.adFind Or ADOCursorOptionEnum.adNotify Or ADOCursorOptionEnum.adMovePrevious 'dynamic
            If LockType <> ADOLockTypeEnum.adLockReadOnly Then
                availableOptions = availableOptions Or ADOCursorOptionEnum.adAddNew Or ADOCursorOptionEnum.adDelete Or _
                    ADOCursorOptionEnum.adUpdate Or ADOCursorOptionEnum.adUpdateBatch
            End If
        ElseIf CursorType = ADOCursorTypeEnum.adOpenStatic AndAlso CursorLocation = ADOCursorLocationEnum.adUseServer Then
            availableOptions = ADOCursorOptionEnum.adFind Or ADOCursorOptionEnum.adNotify Or ADOCursorOptionEnum.adApproxPosition Or _
                ADOCursorOptionEnum.adBookmark Or ADOCursorOptionEnum.adMovePrevious Or ADOCursorOptionEnum.adHoldRecords
        ElseIf CursorType = ADOCursorTypeEnum.adOpenStatic AndAlso CursorLocation = ADOCursorLocationEnum.adUseClient Then
            availableOptions = ADOCursorOptionEnum.adFind Or ADOCursorOptionEnum.adNotify Or ADOCursorOptionEnum.adResync Or _
                ADOCursorOptionEnum.adApproxPosition Or ADOCursorOptionEnum.adBookmark Or ADOCursorOptionEnum.adMovePrevious Or _
                ADOCursorOptionEnum.adHoldRecords
            If LockType <> ADOLockTypeEnum.adLockReadOnly Then
                availableOptions = availableOptions Or ADOCursorOptionEnum.adAddNew Or ADOCursorOptionEnum.adDelete Or _
                    ADOCursorOptionEnum.adUpdate Or ADOCursorOptionEnum.adUpdateBatch
            End If
        End If

        Return (availableOptions And cursorOptions) = cursorOptions
    End Function

    Public Shadows Sub AddNew(Optional ByVal fields As Object = Nothing, _
                              Optional ByVal values As Object = Nothing)
        fields = ADOHelpers.GetRealValue(fields)
        values = ADOHelpers.GetRealValue(values)
        ADOTrace.TraceMethod(Me, fields, values)

        If (fields Is Nothing) <> (values Is Nothing) Then ADOException.WrongArgument()
        CheckIsUpdatable()

        Dim eventStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
        'fire the Event
        OnWillChangeRecord(ADOEventReasonEnum.adRsnAddNew, 1, eventStatus, Me)

        If IsServerCursor() Then
            RemoveDataTableConstraints()
            'clear the server cursor and the local table
            sp_cursor(CursorHandle, CurrentCursorRow)
            DataTable.Rows.Clear()
        End If

        RowIndexBeforeAddNew = RowIndex
        Dim newRow As DataRow = DataTable.NewRow
        DataTable.Rows.Add(newRow)

        Dim newRowView As DataRowView = Nothing
        Dim rowIndx As Integer = FindDataRow(DataView, newRow, newRowView)

        CurrentRecordExists = True

        If rowIndx >= 0 Then
            ' Stays in current data view
            If rowIndx < m_RowIndex Then m_RowIndex += 1
            Dim row As Integer = m_RowIndex
            m_RowIndex = rowIndx
            m_CurrentDataViewRow = Nothing
            OnRecordChangeComplete(ADOEventReasonEnum.adRsnAddNew, 1, Nothing, eventStatus, Me)
            m_CurrentDataViewRow = Nothing
            m_RowIndex = row
            SetRowIndex(rowIndx, ADOEventReasonEnum.adRsnAddNew)
        Else
            ' Not in data view
            Me.m_CurrentDataViewRow = newRowView
        End If

        m_BOF = False
        m_EOF = False

        ' Copy data to record
        If fields IsNot Nothing AndAlso values IsNot Nothing Then
            SetCurrentRowFields(fields, values)
        End If
    End Sub

    Public Shadows Sub Delete(Optional ByVal affectRecords As ADOAffectEnum = ADOAffectEnum.adAffectCurrent)
        ADOTrace.TraceMethod(Me, affectRecords)

        CheckIsUpdatable()
        ADOHelpers.CheckEnumValue(affectRecords)

        If IsServerCursor() AndAlso affectRecords <> ADOAffectEnum.adAffectCurrent Then ADOException.InvalidContext()

        Dim eventStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
        Me.OnWillChangeRecord(ADOEventReasonEnum.adRsnDelete, 1, eventStatus, Me)

        If affectRecords = ADOAffectEnum.adAffectCurrent Then
            If IsServerCursor() Then
                'delete the current row on the connection
                sp_cursor(CursorHandle, 34, 1)
                'decrement the record count if it isn't zero
                If m_RecordCount > 0 Then
                    m_RecordCount -= 1
                End If
            End If

            ' Update local or server cursor
            CurrentDataViewRow.Row.Delete()
            CheckImplicitUpdateBatch()

        ElseIf affectRecords = ADOAffectEnum.adAffectGroup Then

            ' Delete all rows that pass the filter, unfiltered rows may remain
            For i As Integer = RecordCount - 1 To 0 Step -1
                If (DataView.Item(i).Row.RowState <> DataRowState.Deleted) Then
                    DataView.Item(i).Delete()
                End If
            Next

        Else
            ADOException.InvalidContext()
        End If

        OnRecordChangeComplete(ADOEventReasonEnum.adRsnDelete, 1, Nothing, eventStatus, Me)
    End Sub

    Public Overloads Sub Update(Optional ByVal fields As Object = Nothing, _
                                Optional ByVal values As Object = Nothing)
        fields = ADOHelpers.GetRealValue(fields)
        values = ADOHelpers.GetRealValue(values)
        ADOTrace.TraceMethod(Me, fields, values)
        If (fields Is Nothing) <> (values Is Nothing) Then ADOException.WrongArgument()
        CheckIsUpdatable()
        CheckRecordIsUpdatable()

        ' Copy data to record
        If fields IsNot Nothing AndAlso values IsNot Nothing Then
            If TypeOf fields IsNot Object() Then fields = New Object() {fields}
            If TypeOf values IsNot Object() Then values = New Object() {values}
            SetCurrentRowFields(fields, values)
        End If

        If IsServerCursor() Then
            sp_cursor(CursorHandle, CurrentCursorRow)
        Else
            CheckImplicitUpdateBatch()
        End If
    End Sub

    Public Shadows Sub CancelUpdate()
        ADOTrace.TraceMethod(Me)

        If IsForwardOnlyReadOnly() Then Exit Sub

        Dim isAdd As Boolean = (CurrentDataViewRow.Row.RowState = DataRowState.Added)
        CurrentDataViewRow.Row.RejectChanges()
        EditInProgress = False

        ' Since the row may be in different line by sorting and it might missed or duplicate by filtering,
        ' row index can not be the same after actual update by Update command
        If isAdd Then
            SetRowIndex(RowIndexBeforeAddNew, 0)
        End If
    End Sub

    Public Overloads Sub Cancel()
        ADOTrace.TraceMethod(Me)
        ADOHelpers.AbortThread(OpenThread)
    End Sub
#End Region

#Region "Method: NextRecordset"

    'follows NextRecordset. When a command has multiple SQL statements, each gives
    'rise to a Recordset. This function moves on to the next Recordset.
    'By default, ADO returns the number of records affected by the current
    'statement as an out parameter on this call; here the optional argument is used.
    Public Shadows Function NextRecordset(Optional ByRef recordsAffected As Integer = -1) As ADORecordset

        ADOTrace.TraceMethod(Me, recordsAffected)
        CheckIsOpen()
        SqlCommandIndex += 1

        Dim cmdStatements As String() = ADOHelpers.SplitSqlStatements(Me.ActiveCommand.CommandText)
        Dim recordset As ADORecordset = Nothing

        'If there are Recordsets that need to be created from then current SQL statement, add them
        If SqlCommandIndex < cmdStatements.Length Then
            recordset = New ADORecordset(LibraryKind, Nothing)
            recordset.ActiveCommand = ActiveCommand
            recordset.ActiveConnection = ActiveConnection
            recordset.CursorLocation = Me.CursorLocation
            recordset.CursorType = Me.CursorType
            recordset.LockType = Me.LockType
            recordset.MaxRecords = Me.MaxRecords
            recordset.SqlCommandIndex = Me.SqlCommandIndex
            recordset.CreateNetObject(LibraryKind)
        ElseIf Me.ActiveCommand.Command.CommandType = CommandType.StoredProcedure Then
            'Now handle stored procedures to get all the recordsets.
            If Me.CursorLocation = ADOCursorLocationEnum.adUseClient Then
                If CommonDataSet.Tables.Count > 0 Then
                    m_DataTable = CommonDataSet.Tables(0)
                    CommonDataSet.Tables.RemoveAt(0)

                    'Activate default Sort and Filter properties
                    ApplySortAndFilter(Sort, Filter, False)
                    RemoveDataTableConstraints()

                    'the data adapter is no longer needed since we aren't updating
                    'anything in the result set
                    m_DataAdapter = Nothing

                    'the data view is no longer valid since it is based on the previous
                    'table.
                    m_DataView = Nothing

                    'make sure the fields are re-cached when the FieldsObject is
                    'referenced again
                    recordset = Me
                    recordset.m_Fields = Nothing

                    'start off pointing before the first record
                    'reset everything as a new data set
                    SetRowIndex(0, 0)
                End If
            Else
                'now get the next result set from the data reader
                If Me.DataReader IsNot Nothing AndAlso Me.DataReader.NextResult Then
                    'make sure the fields are re-cached when the FieldsObject is
                    'referenced again
                    recordset = Me
                    recordset.m_Fields = Nothing

                    'mark that we are just starting
                    recordset.m_EOF = Not recordset.DataReader.Read
                End If
            End If
        End If

        'close this recordset because it has been replaced
        If recordset IsNot Me Then Me.Close()

        'If we succeded, return the newly prepared Recordset, otherwise Nothing.
        Return recordset
    End Function

#End Region

#Region "Method: CancelBatch, UpdateBatch"
    ''' <summary>
    ''' Cancels a pending batch update. This should be callsed when you are in batch update 
    ''' mode and wish to cancel the changes since the last call to UpdateBatch.
    ''' </summary>
    ''' <param name="affectRecords">
    ''' The set of records to cancel at the time of update
    ''' </param>
    ''' <remarks>
    ''' The adAffectCurrent, adAffectGroup, and adAffectAllChapters options do not cancel batch 
    ''' updates. ADO and data providers ignore these arguments.
    ''' The adAffectGroup value requires that the Filter property be set to a valid setting.
    ''' Calls to CancelBatch fail if you do not first send changes to the provider using 
    ''' UpdateBatch. If a short list of visible records changes, the records are deleted from 
    ''' the view. UpdateBatch and CancelBatch return an error when there are no pending inserts, 
    ''' updates, or deletes.
    ''' Note: For this method to work, the value of the LockType property of the Recordset 
    ''' object must be set to adLockBatchOptimistic.
    ''' </remarks>
    Public Shadows Sub CancelBatch(Optional ByVal affectRecords As _
                                         ADOAffectEnum = ADOAffectEnum.adAffectAll)
        ADOTrace.TraceMethod(Me, affectRecords)
        CheckIsUpdatable()
        If IsServerCursor() Then
            ADOException.InvalidContext()
        End If

        If affectRecords = ADOAffectEnum.adAffectCurrent Then
            CurrentDataViewRow.Row.RejectChanges()
            CurrentDataViewRow.Row.ClearErrors()
        Else
            DataTable.RejectChanges()
        End If

        EditInProgress = False
    End Sub

    ''' <summary>
    ''' Transmits all pending batch update changes to the underlying database.
    ''' </summary>
    ''' <param name="affectRecords">The set of records to update at the time of update</param>
    ''' <remarks>
    ''' UpdateBatch can be used to update one or more records that are affected by pending changes.
    ''' For adAffectGroup to work, the Filter property must be set to a valid value, not, for example, 
    ''' to any predefined ADOFilterGroupEnum value. The adAffectCurrent, adAffectGroup, and 
    ''' adAffectAllChapters options cannot be used to update records that are currently not visible. 
    ''' Calling UpdateBatch with adAffectCurrent, adAffectGroup, or adAffectAllChapters only 
    ''' affects previously visible records that have been changed but then deleted from the view.
    ''' Note: For this method to work, the value of the LockType property of the Recordset object 
    ''' must be set to adLockBatchOptimistic.
    ''' </remarks>
    Public Shadows Sub UpdateBatch(Optional ByVal affectRecords As _
                                         ADOAffectEnum = ADOAffectEnum.adAffectAll)
        ADOTrace.TraceMethod(Me, affectRecords)
        If IsServerCursor() Then
            ADOException.InvalidContext()
        End If

        If affectRecords = ADOAffectEnum.adAffectGroup Then
            If Not IsFilterActive() Then
                ADOException.InvalidContext()
            ElseIf Me.RecordCount = 0 Then
                ADOException.InvalidContext()
            End If

        ElseIf affectRecords = ADOAffectEnum.adAffectCurrent Then
            If BOF OrElse EOF OrElse
               CurrentDataViewRow Is Nothing OrElse
               CurrentDataViewRow.Row.RowState = DataRowState.Unchanged Then Exit Sub
        End If

        ' Disconnected recordset case: Commit saved here and it is supposed to be saved when changed further
        If ActiveConnection Is Nothing Then
            DataTable.AcceptChanges()
            Exit Sub
        End If

        '---------------------------------------------------------------------------------------------
        If IsCustomDisconnectedRecordset AndAlso ActiveCommand Is Nothing Then 'need an explicit exception message for a custom disconnected recordset
            Throw New Exception("Unspecified command object. Pass a DbCommand reference to SetDataTable.")
        End If

        Me.AffectRecords = affectRecords
        With ActiveADOConnection
            .Errors.Clear()
            UpdCriteria = UpdateCriteria
            UpdResync = UpdateResync
            UpdatedFieldIndex = 0

            'Joined queries need separate handling: the changes are applied
            'table by table, with one update command for each table in the join.
            Dim updated As Boolean = False

            'Support for JOIN queries
            Dim sqlCommand As String = ActiveCommand.Command.CommandText
            'select the first field names in a multi-table JOIN into selectFields, and the 2nd field names 
            'into joinFields. These field names can have embedded properties
            Dim checkCachedValue As Boolean = True
            Dim selectFields As String() = Nothing, joinFields As String() = Nothing
            If SplitMultiTableSelect(sqlCommand, checkCachedValue, selectFields, joinFields) Is Nothing Then
                'handles non-join queries
                Try
                    Dim cmdBuilder As DbCommandBuilder = ADOHelpers.CreateCommandBuilder(DataAdapter)

                    'support for distributed transactions
                    If ActiveADOConnection IsNot Nothing AndAlso ActiveADOConnection.Transactions.Count > 0 Then
                        ' copy the transaction to the SQL command
                        Dim activeTrans As DbTransaction = ActiveADOConnection.Transactions.Peek
                        Dim adoCmd As DbCommand = DataAdapter.SelectCommand
                        If adoCmd.Transaction Is Nothing Then
                            adoCmd.Transaction = activeTrans
                        ElseIf adoCmd.Transaction IsNot activeTrans Then
                            Throw New ArgumentException("Can't reuse the same object for different transactions")
                        End If
                    End If

                    'here insert the new records back into the database
                    If DataTable.GetChanges(DataRowState.Added) IsNot Nothing Then
                        'generate the insert command from the update parameters.
                        'note that this will modify the Adapter.
                        If DataAdapter.InsertCommand Is Nothing Then cmdBuilder.GetInsertCommand()
                    End If

                    If DataTable.GetChanges(DataRowState.Modified) IsNot Nothing OrElse DataTable.GetChanges(DataRowState.Deleted) IsNot Nothing Then
                        If DataAdapter.UpdateCommand Is Nothing Then
                            'generate the update command from the update parameters.
                            'by adding the original values this will modify the Adapter
                            cmdBuilder.GetUpdateCommand()
                        End If
                    End If

                    If UpdCriteria = ADOADCPROP_UPDATECRITERIA_ENUM.adCriteriaTimeStamp AndAlso Not IncludeTimeStampField() Then
                        UpdCriteria = ADOADCPROP_UPDATECRITERIA_ENUM.adCriteriaAllCols
                    End If

                    AutoIncrementFieldName = Nothing
                    If Me.Fields.AutoIncrementField IsNot Nothing Then
                        AutoIncrementFieldName = Me.Fields.AutoIncrementField.Name
                    End If
                    CanDeleteFromThisTable = True
                    If UpdateBatch_Core(cmdBuilder, DataTable, True) Then updated = True

                    If updated Then
                        RaiseUpdateBatchError()
                    End If
                    Exit Sub

                Catch e As InvalidOperationException When e.Message.EndsWith("SelectCommand that does not return any key column information.")
                    ADOException.MissingKeyFields()

                Catch e As InvalidOperationException
                    'for LightODBC - Execute has not been called/this recordset might have been closed.
                    'for ADONet - ExecuteReader needs to have been called.
                    UpdCriteria = UpdateCriteria

                End Try
            End If

            'deal with 2 or more tables in a query, UpdateBatch works across all such updateable tables. Non-updateable
            ' tables are locked-out for all cells and cannot be updated.

            '1. get the distinct select fields and distinct join fields by table
            'eg SELECT * FROM ((((Product JOIN Invoice2Product ON Product.ID = ProductID)
            '     JOIN Trade ON Trade.ID = TradeID) JOIN CustomerBase ON ClientID = CustomerBase.ID) JOIN Broker ON IntroducerID = Broker.ID);
            ' NB: the Join graph is such that every adjacent pair of tables is joined using the ON condition

            Dim t1 As String() = Nothing, t2 As String() = Nothing
            Dim tableSelects As String() = SplitMultiTableSelect(ActiveCommand.Command.CommandText, False, t1, t2)
            If tableSelects Is Nothing Then
                Throw New InvalidOperationException("Unsupported SQL syntax")
            End If

            'First a series of dummy select commands and their corresponding command builders.
            Dim enrollCmds As New List(Of DbCommand)(), cmdBuilders As New List(Of DbCommandBuilder)()
            For Each table As String In tableSelects
                Dim dummyCmd As DbCommand = .CreateEnrollCommand(table, CommandType.Text)
                Dim dummyCmdBuilder As DbCommandBuilder = ADOHelpers.CreateCommandBuilder(ADOHelpers.CreateDataAdapter(dummyCmd))
                Try
                    dummyCmdBuilder.GetUpdateCommand()
                Catch e As InvalidOperationException When e.Message.EndsWith("SelectCommand that does not return any key column information.")
                    ADOException.MissingKeyFields()
                End Try
                enrollCmds.Add(dummyCmd) : cmdBuilders.Add(dummyCmdBuilder)
            Next

            'now do a sequence of updates.
            For i As Integer = 0 To enrollCmds.Count - 1
                Dim cmd = enrollCmds(i), cmdBuilder = cmdBuilders(i)
                '-----------------------------------------------------------------
                Dim adap As DbDataAdapter = cmdBuilder.DataAdapter
                Dim tableParts() As String = t1(i).Split(New Char() {"."c})
                Dim thisTable As String = DropEmbeddingChars(tableParts(tableParts.Length - 1))
                If String.IsNullOrEmpty(Me.UniqueTable) Then
                    Me.CanDeleteFromThisTable = True
                Else
                    If Not ADOHelpers.IsAnyOf(Me.UniqueTable, New String() {thisTable}) Then
                        Me.CanDeleteFromThisTable = False
                    Else
                        Me.CanDeleteFromThisTable = True
                        If tableParts.Length >= 2 Then
                            Dim schemaName As String = DropEmbeddingChars(tableParts(tableParts.Length - 2))
                            If Not String.IsNullOrEmpty(Me.UniqueSchema) AndAlso Not ADOHelpers.IsAnyOf(Me.UniqueSchema, New String() {schemaName}) Then
                                Me.CanDeleteFromThisTable = False
                            End If
                        End If
                        Dim catalog As String = ActiveADOConnection.DefaultDatabase
                        If tableParts.Length = 3 Then catalog = DropEmbeddingChars(tableParts(0))
                        If Not String.IsNullOrEmpty(Me.UniqueCatalog) AndAlso Not ADOHelpers.IsAnyOf(Me.UniqueCatalog, New String() {catalog}) Then
                            Me.CanDeleteFromThisTable = False
                        End If
                    End If
                End If
                Me.AutoIncrementFieldName = t2(i)
                Dim MustReject As Boolean = (i = enrollCmds.Count - 1)
                If UpdateBatch_Core(cmdBuilder, Me.DataTable, MustReject) Then updated = True
                'clean up code
                cmd.Dispose() : cmdBuilder.Dispose() : adap.Dispose()
            Next
            If updated Then
                RaiseUpdateBatchError()
            End If
        End With
    End Sub


    ''' <summary>
    ''' Removes the quotes or brackets around a table name
    ''' </summary>
    ''' <param name="tblName"></param>
    ''' <returns></returns>
    Private Function DropEmbeddingChars(tblName As String) As String
        If tblName.Length > 2 AndAlso ((tblName.StartsWith("""") AndAlso tblName.EndsWith("""")) _
            OrElse (tblName.StartsWith("'") AndAlso tblName.EndsWith("'")) OrElse (tblName.StartsWith("[") AndAlso tblName.EndsWith("]"))) Then
            Return tblName.Substring(1, tblName.Length - 2)
        End If
        Return tblName
    End Function

    ''' <param name="cmdBuilder">
    ''' The command builder returned by the caller. Allows the function to work with any database.
    ''' </param>
    ''' <param name="table"></param>
    ''' <param name="acceptChanges"></param>
    ''' <returns></returns>
    Private Function UpdateBatch_Core(ByVal cmdBuilder As DbCommandBuilder, ByVal table As DataTable, acceptChanges As Boolean) As Boolean
        AutoIncreResyncCommand = Nothing
        Dim adapter As DbDataAdapter

        'prepare the command that resyncs the auto-increment field
        If (UpdResync And ADOADCPROP_UPDATERESYNC_ENUM.adResyncAutoIncrement) <> 0 And AutoIncrementFieldName IsNot Nothing Then
            Dim cmdText As String = Nothing
            If ActiveADOConnection.IsSqlServerConnection() Then
                cmdText = "SELECT @@IDENTITY AS SCOPE_ID_COLUMN"
            ElseIf ActiveADOConnection.IsAccessConnection(Nothing) Then
                cmdText = "SELECT @@IDENTITY"
            ElseIf ActiveADOConnection.IsOracleConnection() Then
            End If
            If cmdText IsNot Nothing Then
                AutoIncreResyncCommand = ActiveADOConnection.CreateEnrollCommand(cmdText, CommandType.Text)
            End If
        End If

        'choose the conflict option from the update criteria
        Select Case UpdCriteria
            Case ADOADCPROP_UPDATECRITERIA_ENUM.adCriteriaKey
                cmdBuilder.ConflictOption = ConflictOption.OverwriteChanges
            Case ADOADCPROP_UPDATECRITERIA_ENUM.adCriteriaUpdCols
                cmdBuilder.ConflictOption = ConflictOption.CompareAllSearchableValues
            Case ADOADCPROP_UPDATECRITERIA_ENUM.adCriteriaAllCols
                cmdBuilder.ConflictOption = ConflictOption.CompareAllSearchableValues
            Case ADOADCPROP_UPDATECRITERIA_ENUM.adCriteriaTimeStamp
                cmdBuilder.ConflictOption = ConflictOption.CompareRowVersion
        End Select

        'set the values for all the columns
        cmdBuilder.SetAllValues = BatchUpdatesSetAllValues
        adapter = cmdBuilder.DataAdapter

        'hook up the events
        RegisterDataAdapterHandlers(adapter, True)

        Try
            'This dumps all the changes back into the database.
            'when there is an error during the update then it will
            'fire the OnRowUpdated event.
            adapter.ContinueUpdateOnError = True
            adapter.AcceptChangesDuringUpdate = False
            adapter.Update(table)
        Finally
            'unregister
            RegisterDataAdapterHandlers(adapter, False)
            'clean up and unhook the command builder
            cmdBuilder.DataAdapter = Nothing
            If AutoIncreResyncCommand IsNot Nothing Then AutoIncreResyncCommand.Dispose()
        End Try

        'Based on ADO.Net, Value of the DataRow may not be changed if it has RowError.
        'And state of DataRow may not be changed, if ContinueUpdateOnError = True
        'DataRowState.Added may changed to DataRowState.Unchanged or still DataRowState.Added
        If acceptChanges Then
            For i = (table.Rows.Count - 1) To 0 Step -1
                With table.Rows(i)
                    If Not .HasErrors Then
                        If .RowState = DataRowState.Added OrElse .RowState = DataRowState.Modified OrElse .RowState = DataRowState.Deleted Then
                            .AcceptChanges()
                        End If
                    End If
                End With
            Next
        End If

        Dim hasErrors As Boolean = False
        If Me.AffectRecords = ADOAffectEnum.adAffectCurrent Then
            If CheckRowHasErrors(Me.CurrentDataViewRow.Row) Then hasErrors = True
        ElseIf Me.DataTable.HasErrors Then
            For Each row As DataRow In Me.DataTable.Rows
                If CheckRowHasErrors(row) Then hasErrors = True
            Next
        End If

        Return hasErrors
    End Function

    Private Function CheckRowHasErrors(row As DataRow) As Boolean
        If row.HasErrors AndAlso row.RowError = "Empty row cannot be inserted. Row must have at least one column value set." Then
            ActiveADOConnection.Errors.Add(-2147467259, row.RowError, "")
        End If
        Return row.HasErrors
    End Function

    Private Function IncludeTimeStampField() As Boolean
        ' Checks whether original selection from DB has timestamp field.
        For Each field As ADOField In Me.Fields
            If field.IsTimeStamp() Then Return True
        Next
        Return False
    End Function

    Private Sub RaiseUpdateBatchError()
        If ActiveADOConnection.Errors.Count > 0 Then
            Dim firstError As ADOError = ActiveADOConnection.Errors(0)
            Err.Raise(firstError.Number, firstError.Source, firstError.Description)
        Else
            ADOException.MultipleStepOperation(&H80040E2F)
        End If
    End Sub
#End Region

#Region "private methods: RegisterDataAdapterHandlers, SqlDataAdapter_RowUpdating ..."
    'link up the data adapter and do some checking before the update is run
    Private Sub RegisterDataAdapterHandlers(da As DbDataAdapter, register As Boolean)
        Dim updatingHandler As [Delegate] = Nothing, updatedHandler As [Delegate] = Nothing

        'add the right handler for the RowUpdated function
        If TypeOf da Is Odbc.OdbcDataAdapter Then
            updatingHandler = New Odbc.OdbcRowUpdatingEventHandler(AddressOf OdbcDataAdapter_RowUpdating)
            updatedHandler = New Odbc.OdbcRowUpdatedEventHandler(AddressOf OdbcDataAdapter_RowUpdated)
        End If

        Dim updatingInfo As EventInfo = da.GetType().GetEvent("RowUpdating")
        Dim updatedInfo As EventInfo = da.GetType().GetEvent("RowUpdated")
        If register Then
            Call updatingInfo.AddEventHandler(da, updatingHandler)
            Call updatedInfo.AddEventHandler(da, updatedHandler)
        Else
            Call updatingInfo.RemoveEventHandler(da, updatingHandler)
            Call updatedInfo.RemoveEventHandler(da, updatedHandler)
        End If
    End Sub

    Private Sub SqlDataAdapter_RowUpdating(sender As Object, e As SqlClient.SqlRowUpdatingEventArgs)
        Call DataAdapter_RowUpdating(e.Status, e.Row, e.Command)
    End Sub

    Private Sub OdbcDataAdapter_RowUpdating(sender As Object, _
                                         e As System.Data.Odbc.OdbcRowUpdatingEventArgs)
        Call DataAdapter_RowUpdating(e.Status, e.Row, e.Command)
    End Sub

    Private Sub SqlDataAdapter_RowUpdated(sender As Object, e As SqlClient.SqlRowUpdatedEventArgs)
        Call DataAdapter_RowUpdated(e.Status, e.Row, e.Command, _
                                    e.RecordsAffected, e.Errors)
    End Sub
#End Region

End Class
