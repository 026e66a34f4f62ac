' Wraps an RDO remote data connection as a Windows Forms data control. It opens a resultset on
' demand, shows the current row in bound controls, and moves through the rows with four navigation
' buttons. Property values are kept in private fields until the first read of Resultset runs
' CreateTheRecordset. That method builds the engine, environment, connection, query and resultset
' in that order and copies the cached values onto them. Changing Connect, DataSourceName, SQL or
' Environment closes the open objects, so the next Resultset read reopens them with the new
' values. Navigation first writes pending edits through UpdateRow, then moves, refreshes bound
' controls and raises Reposition; failures go to ShowError.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Linq
Imports DorteTia.VB6Library.Events
Imports RDO

''' <summary>
''' The VB6Object attribute ties the class to the MSRDC.MSRDC ProgID, skips QueryType, and pairs
''' RecordSource with SQL and RecordsetType with ResultsetType.
''' </summary>
<ToolboxItem(True)>
<DefaultEvent("Validate")>
<VB6Object("MSRDC.MSRDC", DependsOnAssemblies:="RDO.dll", IgnoreMembers:="QueryType", _
TranslateProperties:="RecordSource=SQL,RecordsetType=ResultsetType")>
Public Class VB6RemoteData

    '==================================================================================
    ' Properties - the following properties are the same as VB data control properties
    '==================================================================================
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatchCollisionCount() As Integer
        Get
            ' Reading Resultset may open the resultset first. This raises only when opening is not
            ' possible, such as in design mode or with no data source or SQL, or when opening
            ' failed.
            If Resultset Is Nothing Then Err.Raise(-2147467259, , "Resultset not available.")
            Return Resultset.BatchCollisionCount
        End Get
    End Property
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BatchCollisionRows() As Object
        Get
            If Resultset Is Nothing Then Err.Raise(-2147467259, , "Resultset not available.")
            Return Resultset.BatchCollisionRows
        End Get
    End Property
    <DefaultValue(15), Category("Data")>
    Public Property BatchSize() As Integer
        Get
            ' Before the resultset opens, the cached value is returned. Once it is open, the live
            ' value wins.
            If Resultset Is Nothing Then Return m_BatchSize Else Return Resultset.BatchSize
        End Get
        Set(ByVal Value As Integer)
            ' Both the live resultset and the cache are written, so the value is applied again by
            ' CreateTheRecordset after any reopen. Testing Resultset here can itself open the
            ' resultset.
            If Not (Resultset Is Nothing) Then Resultset.BatchSize = Value
            m_BatchSize = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied onto a new resultset inside CreateTheRecordset, under Resume Next.
    ''' </summary>
    Private m_BatchSize As Integer = 15
    Public Sub BeginTrans()
        ' Needs an environment, which exists only after CreateTheRecordset or an explicit
        ' assignment. The cast reaches the transaction methods on the environment interface; with
        ' Environment Nothing the call fails with a null reference.
        CType(Environment, RDO._rdoEnvironment).BeginTrans()
    End Sub
    Public Sub CommitTrans()
        CType(Environment, RDO._rdoEnvironment).CommitTrans()
    End Sub
    Public Sub RollbackTrans()
        CType(Environment, RDO._rdoEnvironment).RollbackTrans()
    End Sub
    Public Sub Cancel()
        ' Does nothing when no resultset can be opened.
        If Resultset Is Nothing Then Exit Sub
        Resultset.Cancel()
    End Sub
    <DefaultValue(""), Category("Data")>
    Public Property Connect() As String
        Get
            Return m_Connect
        End Get
        Set(ByVal Value As String)
            Value = FixNullString(Value)
            ' Only a real change closes the open objects. Setting the same string keeps the
            ' current resultset and connection.
            If m_Connect <> Value Then
                CloseTheRecordset()
            End If
            m_Connect = Value
        End Set
    End Property
    Private m_Connect As String = ""
    <DefaultValue(""), Category("Data")>
    Public Property DataSourceName() As String
        Get
            Return m_DataSourceName
        End Get
        Set(ByVal Value As String)
            Value = FixNullString(Value)
            ' Either a data source name or a connect string must be non-empty before
            ' CreateTheRecordset will open anything.
            If m_DataSourceName <> Value Then
                CloseTheRecordset()
            End If
            m_DataSourceName = Value
        End Set
    End Property
    Private m_DataSourceName As String = ""
    <DefaultValue(0), Category("Data")>
    Public Property CursorDriver() As MSRDC.CursorDriverConstants
        Get
            Return m_CursorDriver
        End Get
        Set(ByVal Value As MSRDC.CursorDriverConstants)
            m_CursorDriver = Value
        End Set
    End Property
    ''' <summary>
    ''' Set as the engine default and on the environment before the connection opens. Changing it
    ''' later has no effect until the next open.
    ''' </summary>
    Private m_CursorDriver As MSRDC.CursorDriverConstants = MSRDC.CursorDriverConstants.rdUseIfNeeded
    <DefaultValue(""), Category("Data")>
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = FixNullString(Value)
        End Set
    End Property
    Private m_Password As String = ""
    <DefaultValue(""), Category("Data")>
    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = FixNullString(Value)
        End Set
    End Property
    Private m_UserName As String = ""
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Connection() As RDO.rdoConnection
        Get
            ' Returns the first connection of the environment. CloseTheRecordset relies on this to
            ' close and remove the connection it opened.
            If Environment IsNot Nothing AndAlso Environment.rdoConnections.Count > 0 Then Return Environment.rdoConnections(0)
            Return Nothing
        End Get
    End Property
    <DefaultValue(GetType(MSRDC.BOFActionConstants), "0"), Category("Behavior")>
    Public Property BOFAction() As MSRDC.BOFActionConstants
        Get
            Return m_BOFAction
        End Get
        Set(ByVal Value As MSRDC.BOFActionConstants)
            m_BOFAction = Value
        End Set
    End Property
    ''' <summary>
    ''' Used only by the Previous button. When MovePrevious lands on BOF and this is rdMoveFirst,
    ''' the cursor is moved back to the first row.
    ''' </summary>
    Private m_BOFAction As MSRDC.BOFActionConstants = MSRDC.BOFActionConstants.rdMoveFirst
    <DefaultValue(GetType(MSRDC.EOFActionConstants), "0"), Category("Behavior")>
    Public Property EOFAction() As MSRDC.EOFActionConstants
        Get
            Return m_EOFAction
        End Get
        Set(ByVal Value As MSRDC.EOFActionConstants)
            m_EOFAction = Value
        End Set
    End Property
    ''' <summary>
    ''' Used when the Next button passes the end. rdMoveLast returns to the last row, and rdAddNew
    ''' starts a new record and keeps Next enabled at EOF.
    ''' </summary>
    Private m_EOFAction As MSRDC.EOFActionConstants = MSRDC.EOFActionConstants.rdMoveLast
    <DefaultValue(CShort(0)), Category("Behavior")>
    Public Property Options() As Short
        Get
            Return m_Options
        End Get
        Set(ByVal Value As Short)
            m_Options = Value
        End Set
    End Property
    Private m_Options As Short = 0
    <DefaultValue(False), Category("Behavior")>
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ReadOnly = Value
        End Set
    End Property
    Private m_ReadOnly As Boolean = False
    <DefaultValue(GetType(MSRDC.ResultsetTypeConstants), "1"), Category("Data")>
    Public Property ResultsetType() As MSRDC.ResultsetTypeConstants
        Get
            Return m_ResultsetType
        End Get
        Set(ByVal Value As MSRDC.ResultsetTypeConstants)
            m_ResultsetType = Value
        End Set
    End Property
    Private m_ResultsetType As MSRDC.ResultsetTypeConstants = MSRDC.ResultsetTypeConstants.rdOpenKeyset
    <DefaultValue(""), Category("Data")>
    Public Property SQL() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            Value = FixNullString(Value)
            ' A new statement closes the current resultset, so the next Resultset read runs the
            ' new SQL.
            If m_SQL <> Value Then
                CloseTheRecordset()
            End If
            m_SQL = Value
        End Set
    End Property
    Private m_SQL As String = ""
    <DefaultValue(30), Category("Behavior")>
    Public Property QueryTimeout() As Integer
        Get
            Return m_QueryTimeout
        End Get
        Set(ByVal Value As Integer)
            m_QueryTimeout = Value
        End Set
    End Property
    ''' <summary>
    ''' Applied to the connection only when greater than zero, so 0 keeps the connection's own
    ''' timeout.
    ''' </summary>
    Private m_QueryTimeout As Integer = 30
    <DefaultValue(15), Category("Behavior")>
    Public Property LoginTimeout() As Integer
        Get
            Return m_LoginTimeout
        End Get
        Set(ByVal Value As Integer)
            m_LoginTimeout = Value
        End Set
    End Property
    Private m_LoginTimeout As Integer = 15
    '  Magic number is RPrompt = rdDriverCompleteRequired
    <DefaultValue(3), Category("Behavior")>
    Public Property Prompt() As MSRDC.PromptConstants
        Get
            Return m_Prompt
        End Get
        Set(ByVal Value As MSRDC.PromptConstants)
            m_Prompt = Value
        End Set
    End Property
    Private m_Prompt As MSRDC.PromptConstants = MSRDC.PromptConstants.rdDriverCompleteRequired
    <DefaultValue(-1), Category("Behavior")>
    Public Property ErrorThreshold() As Integer
        Get
            Return m_ErrorThreshold
        End Get
        Set(ByVal Value As Integer)
            m_ErrorThreshold = Value
        End Set
    End Property
    ''' <summary>
    ''' Written to the engine's default error threshold before the environment is taken.
    ''' </summary>
    Private m_ErrorThreshold As Integer = -1
    <DefaultValue(0), Category("Data")>
    Public Property KeysetSize() As Integer
        Get
            Return m_KeysetSize
        End Get
        Set(ByVal Value As Integer)
            m_KeysetSize = Value
        End Set
    End Property
    Private m_KeysetSize As Integer = 0
    <DefaultValue(3), Category("Data")>
    Public Property LockType() As MSRDC.LockTypeConstants
        Get
            Return m_LockType
        End Get
        Set(ByVal Value As MSRDC.LockTypeConstants)
            m_LockType = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed to both the query and OpenResultset. After opening, it is overwritten with the lock
    ''' type the resultset actually reports.
    ''' </summary>
    Private m_LockType As MSRDC.LockTypeConstants = MSRDC.LockTypeConstants.rdConcurRowver
    <DefaultValue(""), Category("Data")>
    Public Property LogMessages() As String
        Get
            Return m_LogMessages
        End Get
        Set(ByVal Value As String)
            m_LogMessages = Value
        End Set
    End Property
    Private m_LogMessages As String = ""
    <DefaultValue(0), Category("Data")>
    Public Property MaxRows() As Integer
        Get
            Return m_MaxRows
        End Get
        Set(ByVal Value As Integer)
            m_MaxRows = Value
        End Set
    End Property
    ''' <summary>
    ''' Applied to the query only when greater than zero, so the default 0 leaves the query's row
    ''' limit unchanged. RowsetSize follows the same rule.
    ''' </summary>
    Private m_MaxRows As Integer = 0
    <DefaultValue(100), Category("Data")>
    Public Property RowsetSize() As Integer
        Get
            Return m_RowsetSize
        End Get
        Set(ByVal Value As Integer)
            m_RowsetSize = Value
        End Set
    End Property
    Private m_RowsetSize As Integer = 100
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Environment() As RDO.rdoEnvironment
        Get
            Return m_Environment
        End Get
        Set(ByVal Value As RDO.rdoEnvironment)
            ' Compared by reference: assigning a different environment first closes the resultset,
            ' the connection and the current environment.
            If m_Environment IsNot Value Then CloseTheRecordset()
            m_Environment = Value
        End Set
    End Property
    Private m_Environment As RDO.rdoEnvironment
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property EditMode() As Integer
        Get
            ' Reports 0 whenever there is no current row, at BOF or EOF, without asking the
            ' resultset.
            If Not (Resultset Is Nothing) AndAlso Not (Resultset.BOF) AndAlso Not (Resultset.EOF) Then _
                Return Resultset.EditMode
            Return 0
        End Get
    End Property
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Resultset() As RDO.rdoResultset
        Get
            ' Each read with no resultset retries the open. CreateTheRecordset exits quietly when
            ' its prerequisites are missing, so callers must still expect Nothing.
            If m_Resultset Is Nothing Then CreateTheRecordset()
            Return m_Resultset
        End Get
        Set(ByVal Value As RDO.rdoResultset)
            ' An assigned resultset replaces everything. The old resultset, connection and
            ' environment are closed before the new one is stored. Reposition is raised only for a
            ' non-null value, and bound controls are refreshed in both cases.
            If m_Resultset IsNot Value Then
                CloseTheRecordset()
                m_Resultset = Value
                If Not (Value Is Nothing) Then VB6EventDispatcher.Raise(Me, "Reposition")
                UpdateControls()
            End If
        End Set
    End Property
    Private m_Resultset As RDO.rdoResultset
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property UpdateCriteria() As Short
        Get
            If Resultset Is Nothing Then
                Return m_UpdateCriteria
            Else
                Return Resultset.UpdateCriteria
            End If
        End Get
        Set(ByVal Value As Short)
            If Not (Resultset Is Nothing) Then Resultset.UpdateCriteria = Value
            m_UpdateCriteria = Value
        End Set
    End Property
    Private m_UpdateCriteria As Short = 0
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property UpdateOperation() As Short
        Get
            If Resultset Is Nothing Then
                Return m_UpdateOperation
            Else
                Return Resultset.UpdateOperation
            End If
        End Get
        Set(ByVal Value As Short)
            If Not (Resultset Is Nothing) Then Resultset.UpdateOperation = Value
            m_UpdateOperation = Value
        End Set
    End Property
    Private m_UpdateOperation As Short = 0
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Version() As String
        Get
            Return m_Version
        End Get
    End Property
    ''' <summary>
    ''' Filled from the engine in CreateTheRecordset, so it stays empty until a resultset has been
    ''' opened once.
    ''' </summary>
    Private m_Version As String = ""
    '===============================
    ' VB Connection Control methods
    '===============================

    Protected Overrides Sub CreateTheRecordset()
        ' Three guards: nothing opens in design mode or during initialization, without a data
        ' source name or connect string, or without SQL.
        If DesignMode OrElse ObjectIsInitializing Then Exit Sub
        If DataSourceName.Length = 0 AndAlso Connect.Length = 0 Then Exit Sub
        If SQL.Length = 0 Then Exit Sub
        RefreshPending = False
        ' Hooks the parent form's FormClosing through WithEvents, so closing the form runs
        ' validation with action 11.
        MyParentForm = TryCast(ParentForm, VB6Form)
        ' Any failure from here until the resultset opens jumps to ProcError and reaches the user
        ' through ShowError. m_Resultset then stays Nothing and the next read retries.
        On Error GoTo ProcError
        Dim dbc As RDO.rdoConnection
        ' Clears edit flags left from a previous resultset so UpdateRow does not write them into
        ' the new rows.
        For Each ctrl As IVB6BoundControl In BoundControls
            ctrl.DataChanged = False
        Next
        Dim rdoengine As RDO.rdoEngine
        rdoengine = New RDO.rdoEngineClass
        ' one-time fixup of default engine settings
        rdoengine.rdoDefaultCursorDriver = CType(CursorDriver, RDO.CursorDriverConstants)
        rdoengine.rdoDefaultErrorThreshold = ErrorThreshold
        rdoengine.rdoDefaultLoginTimeout = LoginTimeout
        m_Version = rdoengine.rdoVersion
        ' Takes the engine's first environment and gives it the same cursor driver and login
        ' timeout as the engine defaults.
        m_Environment = rdoengine.rdoEnvironments(0)
        m_Environment.CursorDriver = CType(CursorDriver, RDO.CursorDriverConstants)
        m_Environment.LoginTimeout = LoginTimeout
        ' Empty credentials leave the environment's own user name and password in place.
        If UserName.Length > 0 Then m_Environment.UserName = UserName
        If Password.Length > 0 Then m_Environment.Password = Password
        ' Argument order is data source name, prompt mode, read-only flag, connect string,
        ' options.
        dbc = m_Environment.OpenConnection(DataSourceName, Prompt, [ReadOnly], Connect, Options)
        If QueryTimeout > 0 Then dbc.QueryTimeout = QueryTimeout
        dbc.LogMessages = LogMessages
        Dim rdoq As RDO.rdoQuery
        ' The query is created from SQL and receives the keyset, lock, row limit and rowset
        ' settings before it opens.
        rdoq = dbc.CreateQuery("q1", SQL)
        rdoq.KeysetSize = KeysetSize
        rdoq.LockType = CType(LockType, RDO.LockTypeConstants)
        If MaxRows > 0 Then rdoq.MaxRows = MaxRows
        If RowsetSize > 0 Then rdoq.RowsetSize = RowsetSize
        m_Resultset = rdoq.OpenResultset(ResultsetType, LockType, Options)
        LockType = CType(m_Resultset.LockType, MSRDC.LockTypeConstants)
        VB6EventDispatcher.Raise(Me, "QueryCompleted")

        ' The cached batch and update settings are applied on a best-effort basis. A driver that
        ' rejects one of them does not stop the open.
        On Error Resume Next
        m_Resultset.BatchSize = m_BatchSize
        m_Resultset.UpdateCriteria = m_UpdateCriteria
        m_Resultset.UpdateOperation = m_UpdateOperation

        ' Restores error routing to ShowError for the positioning step that follows.
        On Error GoTo ProcError

        ' Places a non-empty resultset on its first row. An empty one, with BOF and EOF both true,
        ' is left as is, and bound controls then receive Nothing.
        If Resultset.BOF AndAlso Not Resultset.EOF Then Resultset.MoveFirst()
        UpdateControls()
        ' The data source is reported as open only after the bound controls show the first row.
        OnDataSourceOpen()
        Exit Sub

ProcError:
        ShowError()
    End Sub
    Protected Overrides Sub CloseTheRecordset()
        ' Each teardown step tolerates failure, so a broken resultset does not prevent closing the
        ' connection and environment. Order matters: resultset, then connection, then environment.
        On Error Resume Next
        If Not (Resultset Is Nothing) Then
            Resultset.Close()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Resultset)
            m_Resultset = Nothing
        End If
        If Not (Connection Is Nothing) Then
            Connection.Close()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Connection)
            Environment.rdoConnections.Remove(Connection)
        End If
        If Not (Environment Is Nothing) Then
            Environment.Close()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Environment)
            m_Environment = Nothing
        End If
        ' Raised even when nothing was open.
        OnDataSourceClose()
    End Sub
    Protected Overrides Property UnderlyingRecordset() As Object
        Get
            Return Resultset
        End Get
        Set(ByVal value As Object)
            ' Anything other than an rdoResultset becomes Nothing through TryCast, which closes
            ' the current objects.
            Resultset = TryCast(value, RDO.rdoResultset)
        End Set
    End Property
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnMoveFirst.Click, btnMovePrevious.Click, btnMoveNext.Click, _
        btnMoveLast.Click
        If Resultset Is Nothing Then Exit Sub
        On Error GoTo ProcError
        If Resultset.BOF AndAlso Resultset.EOF Then
            ' With an empty resultset, only Next with EOFAction rdAddNew continues, so that it can
            ' add the first record. Every other button is ignored.
            If sender IsNot btnMoveNext OrElse EOFAction <> MSRDC.EOFActionConstants.rdAddNew Then Exit Sub
        End If

        If sender Is btnMoveFirst Then
            ' Validate action codes used in this class: 1 first, 2 previous, 3 next, 4 last, 5 add
            ' new, 11 form closing. CheckValidateError also writes pending edits before the cursor
            ' moves.
            If Not CheckValidateError(1) Then Exit Sub
            Resultset.MoveFirst()

        ElseIf sender Is btnMovePrevious Then
            If Not CheckValidateError(2) Then Exit Sub
            Resultset.MovePrevious()
            ' Example: on row 1, Previous moves to BOF. With rdMoveFirst the cursor goes back to
            ' row 1, so the user never sits on BOF.
            If Resultset.BOF AndAlso BOFAction = MSRDC.BOFActionConstants.rdMoveFirst Then _
                Resultset.MoveFirst()

        ElseIf sender Is btnMoveNext Then
            If Not CheckValidateError(3) Then Exit Sub
            ' MoveNext is skipped only when BOF and EOF are both true. That lets rdAddNew reach
            ' AddNew directly on an empty resultset.
            If Not Resultset.EOF OrElse Not Resultset.BOF Then Resultset.MoveNext()
            ' Example: on the last row, Next reaches EOF. rdMoveLast steps back to that last row,
            ' while rdAddNew validates again with action 5 and appends a new record.
            If Resultset.EOF Then
                If EOFAction = MSRDC.EOFActionConstants.rdMoveLast Then
                    CType(Resultset, RDO._rdoResultset).MoveLast()
                ElseIf EOFAction = MSRDC.EOFActionConstants.rdAddNew Then
                    If Not CheckValidateError(5) Then Exit Sub
                    Resultset.AddNew()
                End If
            End If

        ElseIf sender Is btnMoveLast Then
            If Not CheckValidateError(4) Then Exit Sub
            CType(Resultset, RDO._rdoResultset).MoveLast()

        End If

        ' Controls are reloaded before Reposition, so handlers see the values of the new row.
        UpdateControls()
        VB6EventDispatcher.Raise(Me, "Reposition")
        btnMovePrevious.Enabled = Not Resultset.BOF
        ' After a move, Next is disabled at EOF even with rdAddNew. Refresh applies the rdAddNew
        ' exception instead.
        btnMoveNext.Enabled = Not Resultset.EOF
        Exit Sub

ProcError:
        ShowError()
    End Sub
    Protected Overrides Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl)
        If Resultset Is Nothing Then Exit Sub

        ' Controls with no DataField are left untouched.
        If ctrl.DataField.Length = 0 Then Exit Sub
        Dim newValue As Object = Nothing
        ' Away from a current row (BOF or EOF) the control receives Nothing, which clears the
        ' value it shows.
        If Not Resultset.BOF AndAlso Not Resultset.EOF AndAlso ctrl.DataField.Length > 0 Then
            newValue = Resultset.rdoColumns(ctrl.DataField).Value
        End If
        ctrl.BoundValue = newValue
        If ctrl.DataField.Length > 0 Then
            ' Resetting DataChanged keeps this programmatic load from being mistaken for a user
            ' edit by CheckPendingChanges.
            ctrl.DataChanged = False
        End If
    End Sub
    ''' <summary>
    ''' Edits stay in the controls until UpdateRow collects them. Nothing is written as each control
    ''' changes.
    ''' </summary>
    Protected Overrides Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl)
        'do nothing until update
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' All four buttons are disabled when there is no resultset or it is empty.
        If Resultset Is Nothing OrElse Resultset.BOF AndAlso Resultset.EOF Then
            btnMoveFirst.Enabled = False
            btnMovePrevious.Enabled = False
            btnMoveNext.Enabled = False
            btnMoveLast.Enabled = False
        Else
            btnMoveFirst.Enabled = True
            btnMovePrevious.Enabled = Not Resultset.BOF
            ' Example: at EOF with EOFAction rdAddNew, Next stays enabled so the user can add a
            ' row. With any other EOFAction it is disabled.
            btnMoveNext.Enabled = Not (Resultset.EOF AndAlso _
                                       EOFAction <> MSRDC.EOFActionConstants.rdAddNew)
            btnMoveLast.Enabled = True
        End If
    End Sub
    Public Sub UpdateControls()
        If Resultset Is Nothing Then Exit Sub
        For Each b As IVB6BoundControl In BoundControls
            Try
                ' A failure in one control, such as a DataField that matches no column, is
                ' swallowed so the remaining controls still update.
                UpdateBoundControl(b)
            Catch ex As Exception
            End Try
        Next
    End Sub
    Public Sub UpdateControls(ByVal raiseRepositionEvent As Boolean)
        ' Reposition is raised before the reload, unlike Button_Click, which raises it after.
        If raiseRepositionEvent Then VB6EventDispatcher.Raise(Me, "Reposition")
        UpdateControls()
    End Sub
    ''' <summary>
    ''' Writes the bound controls' pending edits to the current row. It does nothing when the
    ''' resultset is not updatable, or when the cursor is at BOF or EOF with no
    ''' AddNew or Edit in progress.
    ''' </summary>
    Public Sub UpdateRow()
        If Resultset Is Nothing Then Exit Sub
        If Not (Resultset Is Nothing) AndAlso Not (Resultset.Updatable) Then Exit Sub
        If Resultset.BOF AndAlso Resultset.EditMode = 0 Then Exit Sub
        If Resultset.EOF AndAlso Resultset.EditMode = 0 Then Exit Sub
        ' With no edit in progress, Edit is started only if some bound control has a pending
        ' change. Otherwise there is nothing to write.
        If Resultset.EditMode = 0 Then
            If Not CheckPendingChanges() Then Exit Sub
            Resultset.Edit()
        End If
        For Each b As IVB6BoundControl In BoundControls
            If b.DataField.Length = 0 Then Continue For
            If Not b.DataChanged Then Continue For
            Try
                Dim newValue As Object = b.BoundValue
                ' A BoundValue that is an Exception object is skipped, so its column and
                ' DataChanged flag keep their current state.
                If TypeOf newValue Is Exception Then Continue For
                Resultset.rdoColumns(b.DataField).Value = newValue
                If b.DataField.Length > 0 Then
                    b.DataChanged = False
                End If
            Catch ex As Exception
                Throw
            End Try
        Next
        ' Commits only while an edit or AddNew is active. For example, after Resultset_AddNew,
        ' EditMode is nonzero and Update inserts the row.
        If Resultset.EditMode <> 0 Then Resultset.Update()
    End Sub
    Public Event [Error] As VB6RemoteDataErrorEventHandler
    Public Event Reposition As VB6EventHandler
    Public Event QueryCompleted As VB6EventHandler
    Public Event Validate As VB6DataEventHandler

    ''' <summary>
    ''' Assigned in CreateTheRecordset. Its FormClosing event lets unsaved edits be validated and
    ''' written before the form goes away.
    ''' </summary>
    Private WithEvents MyParentForm As VB6Form

    Private Sub MyParentForm_FormClosing(ByVal sender As Object, _
        ByVal e As FormClosingEventArgs) Handles MyParentForm.FormClosing
        If Not CheckValidateError(11) Then
            ' The form close is cancelled when validation reports that the action should not go
            ' ahead.
            e.Cancel = True
        End If
    End Sub
    Private Sub ShowError()
        ' A handler of the Error event may set handled to True to suppress the message box.
        ' Otherwise the error description is shown as a critical message.
        Dim handled As Boolean = False
        ' Err still holds the failure that jumped to ProcError, so its number, description, source
        ' and help data are forwarded unchanged.
        VB6RemoteDataErrorEventDispatcher.Raise(Me, "Error", Err.Number, Err.Description, Err.Number, _
                                 Err.Source, Err.HelpFile, Err.HelpContext, handled)
        If Not handled Then VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.Critical, _
                                    "MSRDC ERROR")
    End Sub
    Private Function CheckValidateError(ByVal action As Integer) As Boolean
        ' changed becomes -1 when any bound control has an unsaved edit and 0 otherwise, because
        ' CShort converts True to -1.
        Dim changed As Short = CShort(CheckPendingChanges())
        VB6DataEventDispatcher.Raise(Me, "Validate", action, changed)
        ' Pending edits are written through UpdateRow after Validate has been raised, before the
        ' caller moves the cursor.
        If changed <> 0 Then
            UpdateRow()
        End If
        Return (action <> 0)
    End Function
    Private Function CheckPendingChanges() As Boolean
        For Each ctrl As IVB6BoundControl In BoundControls
            ' Stops at the first bound control that has a DataField and an unsaved edit. Controls
            ' without a field never count.
            If ctrl.DataField.Length > 0 AndAlso ctrl.DataChanged Then _
                Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Every Resultset_ wrapper that moves or requeries calls UpdateRow first so edits on the
    ''' current row are not lost. Afterwards it reloads the controls and raises Reposition.
    ''' </summary>
    Public Sub Resultset_Move(ByVal rows As Integer, Optional ByVal startBookmark As Object = Nothing)
        UpdateRow()

        CType(Resultset, RDO._rdoResultset).Move(rows, startBookmark)
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MoveFirst()
        UpdateRow()
        Resultset.MoveFirst()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MovePrevious()
        UpdateRow()
        Resultset.MovePrevious()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MoveNext()
        UpdateRow()
        Resultset.MoveNext()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_MoveLast()
        UpdateRow()
        CType(Resultset, RDO._rdoResultset).MoveLast()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_AddNew()
        UpdateRow()
        Resultset.AddNew()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_Update()
        UpdateRow()
    End Sub
    Public Sub Resultset_CancelUpdate()
        ' UpdateRow is skipped because the edits are being discarded. The reload then shows the
        ' row's stored values again.
        Resultset.CancelUpdate()
        UpdateControls(True)
    End Sub
    Public Sub Resultset_Requery(Optional ByVal options As Object = Nothing)
        UpdateRow()
        CType(Resultset, RDO._rdoResultset).Requery(options)
        UpdateControls(True)
    End Sub
    Public Sub Resultset_BatchUpdate(Optional ByVal singleRow As Object = Nothing, _
        Optional ByVal force As Object = Nothing)
        UpdateRow()
        CType(Resultset, RDO._rdoResultset).BatchUpdate(singleRow, force)
        UpdateControls(True)
    End Sub
    Public Sub Resultset_CancelBatch(Optional ByVal singleRow As Object = Nothing)
        ' UpdateRow is skipped here as well, so pending control edits are not written before the
        ' batch is cancelled.
        CType(Resultset, RDO._rdoResultset).CancelBatch(singleRow)
        UpdateControls(True)
    End Sub
    Public Function Resultset_MoreResults() As Boolean
        UpdateRow()
        ' The result is returned through the function name after edits are written and before the
        ' controls are refreshed.
        Resultset_MoreResults = Resultset.MoreResults()
        UpdateControls(True)
    End Function
    Public Sub Resultset_Resync()
        ' No UpdateRow here: the current row is re-read and the controls then show the fresh
        ' values.
        Resultset.Resync()
        UpdateControls(True)
    End Sub
    <Browsable(False)>
    Public Property Resultset_Bookmark() As Object
        Get
            Return Resultset.Bookmark
        End Get
        Set(ByVal Value As Object)
            UpdateRow()
            ' The setter writes edits before jumping to the bookmark. The getter only reads and
            ' writes nothing.
            Resultset.Bookmark = Value
            UpdateControls(True)
        End Set
    End Property
    <Browsable(False)>
    Public Property Resultset_AbsolutePosition() As Integer
        Get
            Return Resultset.AbsolutePosition
        End Get
        Set(ByVal Value As Integer)
            UpdateRow()
            ' An absolute position jump also saves pending edits first and then reloads the
            ' controls.
            Resultset.AbsolutePosition = Value
            UpdateControls(True)
        End Set
    End Property
    <Browsable(False)>
    Public Property Resultset_PercentPosition() As Single
        Get
            Return Resultset.PercentPosition
        End Get
        Set(ByVal Value As Single)
            UpdateRow()
            Resultset.PercentPosition = Value
            UpdateControls(True)
        End Set
    End Property

    '============================================================================
    ' Properties - the following properties are from the form's host interfaces
    '============================================================================
    <Browsable(True), Localizable(True), DefaultValue(False), System.ComponentModel.Category("Appearance"), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Shadows Property RightToLeft() As Boolean
        Get
            ' Stored through VB6Utils instead of the base RightToLeft property, which this
            ' declaration shadows.
            Return VB6Utils.GetRightToLeft(Me)
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetRightToLeft(Me, Value)
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontName() As String
        Get
            Return Font.Name
        End Get
        Set(ByVal Value As String)
            ' Font objects cannot be changed in place, so a new one is built with the current size
            ' and style. Setting the same name does nothing.
            If Value <> FontName Then Font = New Drawing.Font(Value, _
                Font.Size, Font.Style)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Keeps the name and style and replaces only the size. Setting an equal size builds
            ' nothing.
            If Value <> FontSize Then Font = New Drawing.Font(Font.Name, _
                Value, Font.Style)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' The style flags go through SetVB6FontStyle, which takes one style and a Boolean for
            ' that flag.
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Bold, Value)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Italic, Value)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Strikeout, _
                Value)
        End Set
    End Property
    <Browsable(False), System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Underline, Value)
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
        Browsable(False), VB6Annotation(WarningID:=VB6WarningID.Appearance), Obsolete("The Appearance property isn't supported. Assigning a zero value throws an exception.")> _
    Public Shadows Property Appearance() As MSRDC.AppearanceConstants
        Get
            ' Always reports rd3DBevel. Assigning rd3DBevel is accepted silently; any other value
            ' goes to VB6Errors.UnsupportedMember.
            Return MSRDC.AppearanceConstants.rd3DBevel
        End Get
        Set(ByVal Value As MSRDC.AppearanceConstants)
            If Value <> MSRDC.AppearanceConstants.rd3DBevel Then _
                VB6Errors.UnsupportedMember(Me, "The Appearance property " &
                                            "isn't supported. Assigning a zero " &
                                            "value throws an exception.")
        End Set
    End Property
    Public Event Resize As VB6EventHandler
    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        ' The VB6-style Resize event is raised after the base class has handled the resize.
        VB6EventDispatcher.Raise(Me, "Resize")
    End Sub

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6RemoteData
        ' Lets a VB6Variant be assigned to this control type implicitly, with the conversion done
        ' by VB6Variant.ConvertToType. The reverse operator wraps the control back into a variant.
        Return VB6Variant.ConvertToType(Of VB6RemoteData)(var)
    End Operator
    Public Shared Widening Operator CType(ByVal obj As VB6RemoteData) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6RemoteData)(obj)
    End Operator

End Class
