' Wraps an ADO.NET DbConnection (OleDb, SqlClient or Odbc, chosen by library kind) in an ADO-style
' Connection object with ADO property names, enum values, error numbers and events. Open rewrites
' the connection string: bare names become DSN or Data Source, the Access Mode attribute is
' synced, and credentials are merged in. It then opens synchronously or on a background thread
' through OpenCore, and Close undoes this state. Provider checks for SQL Server, ODBC, Access and
' Oracle are cached in Object fields, which the ConnectionString setter, Open and Close reset to
' Nothing. Transactions sit on a stack whose top is enlisted into commands from
' CreateEnrollCommand, and each event passes through an On... method that honours
' adStatusUnwantedEvent.
Option Explicit On
Option Strict On
Option Infer On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library

''' <summary>
''' Registered for COM under its own ProgId while VB6Object maps it to the ADODB.Connection name;
''' ConnectionString is both the default property here and DispId(0) below.
''' </summary>
<ProgId("ADOLibrary.Connection")>
<VB6Object("ADODB.Connection")>
<DefaultProperty("ConnectionString")>
Public Class ADOConnection
    Inherits ADOElementBase

''' <summary>
''' Shared across all instances, so setting it changes what Version reports on every connection,
''' including ones already created.
''' </summary>
Public Shared Property DefaultVersion As String
    Get
        Return m_DefaultVersion
    End Get
    Set(ByVal value As String)
        m_DefaultVersion = value
    End Set
End Property
Private Shared m_DefaultVersion As String = "2.8"

Public Property IgnoreDataSchema As Boolean
    Get
        Return m_IgnoreDataSchema
    End Get
    Set(ByVal value As Boolean)
        m_IgnoreDataSchema = value
    End Set
End Property
''' <summary>
''' Taken from ADOConfig when the instance is created; Execute copies it onto each ADOCommand it
''' builds.
''' </summary>
Private m_IgnoreDataSchema As Boolean = ADOConfig.IgnoreDataSchema

Public ReadOnly Property Connection As Data.Common.DbConnection
    Get
        Return m_Connection
    End Get
End Property
Private m_Connection As Data.Common.DbConnection

Public ReadOnly Property OdbcConnection As Data.Odbc.OdbcConnection
    Get
        ' Gives Nothing for OleDb and SqlClient connections, so callers such as SetEventHandlers
        ' use it as the ODBC test.
        Return TryCast(Connection, Data.Odbc.OdbcConnection)
    End Get
End Property

''' <summary>
''' Lazily opens a second ADOConnection of the same library kind from ServiceConnectionString, which
''' Open captures. On every access it also moves that connection to the main connection's current
''' database. When Open set DontUseServiceConnection, for an Access string opened with Share Deny
''' Read, this connection itself is returned instead.
''' </summary>
Friend ReadOnly Property ServiceConnection As ADOConnection
    Get
        If DontUseServiceConnection Then Return Me

        If m_ServiceConnection Is Nothing AndAlso Connection IsNot Nothing Then
            m_ServiceConnection = New ADOConnection(LibraryKind)
            m_ServiceConnection.ConnectionString = ServiceConnectionString
            ' The Nothing arguments make Open use the ConnectionString just assigned, and Nothing
            ' for the Integer options becomes 0, so bit 16 is clear and this open is synchronous.
            m_ServiceConnection.Open(Nothing, Nothing, Nothing)
        End If

        ' Checked on every access rather than only at creation, because the main connection's
        ' database can change later through DefaultDatabase or ChangeDatabase.
        Dim dbName As String = Connection.Database
        If Not String.IsNullOrEmpty(dbName) AndAlso m_ServiceConnection.Connection.Database <> dbName Then
            m_ServiceConnection.Connection.ChangeDatabase(dbName)
        End If

        Return m_ServiceConnection
    End Get
End Property
''' <summary>
''' Both are set on every Open: the string includes merged credentials, and the flag decides whether
''' ServiceConnection hands out a second connection.
''' </summary>
Private ServiceConnectionString As String
Private DontUseServiceConnection As Boolean
Private m_ServiceConnection As ADOConnection = Nothing

Public ReadOnly Property CurrentTransaction As Data.Common.DbTransaction
    Get
        ' The stack top is the innermost open transaction; an empty stack gives Nothing.
        If Transactions.Count > 0 Then Return Transactions.Peek Else Return Nothing
    End Get
End Property

#Region "Constructors"

Public Sub New()
    MyClass.New(ADOConfig.LibraryKind)
    Call ADOTrace.TraceMethod(Me)
End Sub
Public Sub New(ByVal connectionString As String)
    MyClass.New(ADOConfig.LibraryKind, connectionString)
End Sub
''' <summary>
''' SetLibraryKind and CreateNetObject run before the ConnectionString assignment. The setter calls
''' IsOpen, which reads Connection.State, and ExtractConnectionStringAttributes, which branches on
''' LibraryKind, so both must already exist.
''' </summary>
Public Sub New(ByVal libraryKind As ADOLibraryKind, Optional ByVal connectionString As String = Nothing)
    SetLibraryKind(libraryKind, connectionString)
    CreateNetObject(libraryKind)
    Me.ConnectionString = connectionString
End Sub

#End Region

#Region "Synchronization support"

Public Property SynchronizingObject As ComponentModel.ISynchronizeInvoke
    Get
        Return m_SynchronizingObject
    End Get
    Set(ByVal value As ComponentModel.ISynchronizeInvoke)
        m_SynchronizingObject = value
    End Set
End Property
Private m_SynchronizingObject As ComponentModel.ISynchronizeInvoke = ADOConfig.SynchronizingObject

''' <summary>
''' True only when a synchronizing object is set and the current thread is not the one it serves;
''' OnConnectComplete uses this to marshal the event.
''' </summary>
Protected Function UseSynchronizingObject() As Boolean
    Return SynchronizingObject IsNot Nothing AndAlso SynchronizingObject.InvokeRequired
End Function

#End Region

''' <summary>
''' Picks the ADO.NET connection type for the kind; any other kind, OracleClient included, goes to
''' ADOException.UnsupportedLibraryKind.
''' </summary>
Protected Overrides Sub CreateNetObject(libraryKind As ADOLibraryKind)
    Select Case libraryKind
        Case ADOLibraryKind.OleDb : m_Connection = New Data.OleDb.OleDbConnection
        Case ADOLibraryKind.SqlClient : m_Connection = New Data.SqlClient.SqlConnection
        Case ADOLibraryKind.Odbc : m_Connection = New Data.Odbc.OdbcConnection
        Case Else : ADOException.UnsupportedLibraryKind()
    End Select
    MyBase.CreateNetObject(libraryKind)
End Sub

''' <summary>
''' InfoMessage is hooked only for ODBC, since only OdbcConnection supplies
''' OdbcInfoMessageEventArgs. Removal uses the same AddressOf targets, so it detaches exactly what
''' registration attached.
''' </summary>
Protected Overrides Sub SetEventHandlers(ByVal register As Boolean)
    If register Then
        AddHandler Connection.StateChange, AddressOf Connection_StateChange
        If OdbcConnection IsNot Nothing Then
            AddHandler OdbcConnection.InfoMessage, AddressOf ODBCConnection_InfoMessage
        End If
    Else
        RemoveHandler Connection.StateChange, AddressOf Connection_StateChange
        If OdbcConnection IsNot Nothing Then
            RemoveHandler OdbcConnection.InfoMessage, AddressOf ODBCConnection_InfoMessage
        End If
    End If
End Sub

#Region "Helpers"

Friend Function IsOpen() As Boolean
    ' ConnectionState is a flag set, so this tests the Open bit; for example Open Or Executing
    ' still counts as open.
    Return (Connection.State And Data.ConnectionState.Open) <> 0
End Function

Friend Sub RaiseErrorIfOpen()
    ' A background open still in progress is reported before the state test, because
    ' Connection.State can read Closed while OpenThread is running.
    If OpenThread IsNot Nothing Then
        ADOException.ConnectingAsynchronously()
    ElseIf IsOpen() Then
        ADOException.ObjectIsOpen()
    End If
End Sub

Friend Sub RaiseErrorIfClosed()
    If OpenThread IsNot Nothing Then
        ADOException.ConnectingAsynchronously()
    ElseIf Not IsOpen() Then
        ADOException.ObjectIsClosed()
    End If
End Sub

''' <summary>
''' An empty connString falls back to the ConnectionString property, which gives the live
''' connection's string while open. A missing attribute yields defaultValue, for example
''' GetConnectionAttribute("Packet Size", Nothing, "4096") returns "4096" when the string has no
''' Packet Size.
''' </summary>
Friend Function GetConnectionAttribute(ByVal name As String,
                                       Optional ByVal alternateName As String = Nothing,
                                       Optional ByVal defaultValue As String = "",
                                       Optional ByVal connString As String = Nothing) As String
    If String.IsNullOrEmpty(connString) Then connString = ConnectionString
    Dim res As String = ADOHelpers.GetAttribute(connString, name, alternateName)
    If res Is Nothing Then res = defaultValue
    Return res
End Function

''' <summary>
''' Holds Nothing when not yet computed, otherwise a boxed Boolean. The same pattern is used by the
''' three fields below, and all four are cleared together whenever the connection string can change.
''' </summary>
Private m_IsSqlServerConnection As Object
Friend Function IsSqlServerConnection() As Boolean
    If m_IsSqlServerConnection Is Nothing Then
        ' SqlClient always counts. For other kinds the Provider must be sqloledb with an optional
        ' dotted suffix, ignoring case: "SQLOLEDB.1" matches but "SQLOLEDBX" does not.
        m_IsSqlServerConnection = LibraryKind = ADOLibraryKind.SqlClient OrElse
            Regex.IsMatch(GetConnectionAttribute("Provider"),
                          "^sqloledb(\..+)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    End If
    Return CBool(m_IsSqlServerConnection)
End Function

Private m_IsOdbcConnection As Object
Friend Function IsOdbcConnection() As Boolean
    If m_IsOdbcConnection Is Nothing Then
        Dim providerName As String = GetConnectionAttribute("Provider")
        ' A string with no Provider attribute counts as ODBC, because GetConnectionAttribute
        ' returns "" for it.
        m_IsOdbcConnection = String.IsNullOrEmpty(providerName) OrElse
            ADOHelpers.IsAnyOf(providerName, "msdasql")
    End If
    Return CBool(m_IsOdbcConnection)
End Function

Private m_IsAccessConnection As Object
''' <summary>
''' connString lets Open test the string it is about to use before m_ConnectionString is updated.
''' The result is still cached, so the first string tested after a reset decides the answer until
''' the next reset.
''' </summary>
Friend Function IsAccessConnection(Optional ByVal connString As String = Nothing) As Boolean
    If m_IsAccessConnection Is Nothing Then
        Dim providerName As String = GetConnectionAttribute("Provider", , , connString)
        ' \b lets versioned names such as "Microsoft.ACE.OLEDB.12.0" or "Microsoft.Jet.OLEDB.4.0"
        ' match, ignoring case.
        m_IsAccessConnection = providerName IsNot Nothing AndAlso
            Regex.IsMatch(providerName, "^Microsoft\.(Jet|ACE)\.OLEDB\b", RegexOptions.IgnoreCase)
    End If
    Return CBool(m_IsAccessConnection)
End Function

Private m_IsOracleConnection As Object
Friend Function IsOracleConnection() As Boolean
    If m_IsOracleConnection Is Nothing Then
        ' Same pattern as IsSqlServerConnection: OracleClient always counts, otherwise the
        ' Provider must be oraoledb with an optional dotted suffix.
        m_IsOracleConnection = LibraryKind = ADOLibraryKind.OracleClient OrElse
            Regex.IsMatch(GetConnectionAttribute("Provider"),
                          "^oraoledb(\..+)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    End If
    Return CBool(m_IsOracleConnection)
End Function

''' <summary>
''' Commands built here carry the innermost pending transaction. ADO.NET providers such as SqlClient
''' reject a command without its Transaction set while a local transaction is pending on the
''' connection.
''' </summary>
Friend Function CreateEnrollCommand(ByVal cmdText As String, Optional ByVal cmdType As Data.CommandType = Data.CommandType.Text) As Data.Common.DbCommand
    Dim cmd As Data.Common.DbCommand = Connection.CreateCommand
    If Transactions.Count > 0 Then
        cmd.Transaction = Transactions.Peek
    End If
    cmd.CommandText = cmdText
    cmd.CommandType = cmdType
    Return cmd
End Function

#End Region

#Region "Child recordsets"

''' <summary>
''' Weak references keep this list from holding recordsets alive; Close walks it to close the ones
''' still open.
''' </summary>
Private ChildRecordsetsWR As New List(Of WeakReference)

Friend Sub AddChildRecordset(ByVal rs As ADORecordset)
    ' Client-cursor recordsets are not tracked, so Close leaves them open. A recordset already in
    ' the list is not added twice.
    If rs.CursorLocation <> ADOCursorLocationEnum.adUseClient Then
        If FindChildRecordset(rs) < 0 Then ChildRecordsetsWR.Add(New WeakReference(rs))
    End If
End Sub

Friend Sub RemoveChildRecordset(ByVal rs As ADORecordset)
    Dim index As Integer = FindChildRecordset(rs)
    If index >= 0 Then ChildRecordsetsWR.RemoveAt(index)
End Sub

''' <summary>
''' Compares by reference. Entries whose recordset has been collected have a Nothing Target, never
''' match, and stay in the list until Close clears it.
''' </summary>
Friend Function FindChildRecordset(ByVal rs As ADORecordset) As Integer
    For k As Integer = 0 To ChildRecordsetsWR.Count - 1
        If TryCast(ChildRecordsetsWR(k).Target, ADORecordset) Is rs Then Return k
    Next
    Return -1
End Function

#End Region

#Region "Members"

Public ReadOnly Property Errors As ADOErrors
    Get
        ' Created on first use, and the same collection is then filled by ODBC info messages and
        ' read by OnInfoMessage.
        If m_Errors Is Nothing Then m_Errors = (New ADOErrors(Me))
        Return m_Errors
    End Get
End Property
Private m_Errors As ADOErrors

Public Property ConnectionTimeout As Integer
    Get
        Call ADOTrace.TraceMethod(Me)
        ' While open, the getter reports the provider's live timeout; while closed, it reports the
        ' last value assigned.
        If IsOpen() Then
            Return Connection.ConnectionTimeout
        Else
            Return m_ConnectionTimeout
        End If
    End Get
    Set(ByVal value As Integer)
        Call ADOTrace.TraceMethod(Me, value)
        ' An open ODBC connection accepts a new timeout directly. For any other kind,
        ' RaiseErrorIfOpen refuses the change while open or while a background open is pending.
        ' Negative values are rejected on both paths.
        If IsOpen() AndAlso OdbcConnection IsNot Nothing Then
            ADOHelpers.CheckNonNegative(value)
            OdbcConnection.ConnectionTimeout = value
        Else
            RaiseErrorIfOpen()
            ADOHelpers.CheckNonNegative(value)
        End If
        m_ConnectionTimeout = value
    End Set
End Property
Private CONNECTIONTIMEOUT_DEFAULT As Integer = 15
Private m_ConnectionTimeout As Integer = CONNECTIONTIMEOUT_DEFAULT

Public Property CommandTimeout As Integer
    Get
        Call ADOTrace.TraceMethodReturn(Me, m_CommandTimeout)
        Return m_CommandTimeout
    End Get
    Set(ByVal value As Integer)
        Call ADOTrace.TraceMethod(Me, value)
        ADOHelpers.CheckNonNegative(value)
        m_CommandTimeout = value
    End Set
End Property
''' <summary>
''' Default of 30 is copied onto each ADOCommand that Execute creates.
''' </summary>
Private m_CommandTimeout As Integer = 30

Public Property CursorLocation As ADOCursorLocationEnum
    Get
        Call ADOTrace.TraceMethodReturn(Me, m_CursorLocation)
        Return m_CursorLocation
    End Get
    Set(ByVal value As ADOCursorLocationEnum)
        Call ADOTrace.TraceMethod(Me, value)
        ADOHelpers.CheckEnumValue(value)
        m_CursorLocation = value
    End Set
End Property
''' <summary>
''' Recordsets with this cursor location are not tracked by AddChildRecordset.
''' </summary>
Private m_CursorLocation As ADOCursorLocationEnum = ADOCursorLocationEnum.adUseClient

Public Property IsolationLevel As ADOIsolationLevelEnum
    Get
        Call ADOTrace.TraceMethodReturn(Me, m_IsolationLevel)
        Return m_IsolationLevel
    End Get
    Set(ByVal value As ADOIsolationLevelEnum)
        Call ADOTrace.TraceMethod(Me, value)
        ADOHelpers.CheckEnumValue(value)
        m_IsolationLevel = value
    End Set
End Property
''' <summary>
''' BeginTrans converts this by numeric cast to System.Data.IsolationLevel before calling
''' BeginTransaction.
''' </summary>
Private m_IsolationLevel As ADOIsolationLevelEnum = ADOIsolationLevelEnum.adXactCursorStability

<DispId(0)>
Public Property ConnectionString As String
    Get
        Call ADOTrace.TraceMethod(Me)
        ' While open, the provider's own copy of the string is returned rather than the stored
        ' one.
        If IsOpen() Then
            Return Connection.ConnectionString
        Else
            Return m_ConnectionString
        End If
    End Get
    Set(ByVal value As String)
        Call ADOTrace.TraceMethod(Me, value)
        ' Refused while open or while a background open is pending. SaveConnectionString keeps
        ' this assigned value so Close can put it back after Open has replaced m_ConnectionString.
        RaiseErrorIfOpen()
        m_ConnectionString = ADOHelpers.FixNullString(value)
        SaveConnectionString = m_ConnectionString

        ' The caches must be cleared before ExtractConnectionStringAttributes, which calls
        ' IsSqlServerConnection; otherwise it would answer for the previous string. Mode is reset
        ' so that Open derives it again for Access.
        m_IsSqlServerConnection = Nothing
        m_IsOdbcConnection = Nothing
        m_IsAccessConnection = Nothing
        m_IsOracleConnection = Nothing
        ExtractConnectionStringAttributes(m_ConnectionString)
        m_Mode = ADOConnectModeEnum.adModeUnknown
    End Set
End Property
Private m_ConnectionString As String = ""
Private SaveConnectionString As String = ""

''' <summary>
''' For SqlClient, Odbc and OracleClient, Provider is fixed by library kind; for OleDb it is read
''' from the string's Provider attribute. For SQL Server, DefaultDatabase starts as "master" unless
''' the string names a Database or Initial Catalog. OpenCore calls this again with the live string
''' after opening.
''' </summary>
Private Sub ExtractConnectionStringAttributes(ByVal connectionString As String)
    If LibraryKind = ADOLibraryKind.SqlClient Then
        m_Provider = "SQLOLEDB"
    ElseIf LibraryKind = ADOLibraryKind.Odbc Then
        m_Provider = "MSDASQL"
    ElseIf LibraryKind = ADOLibraryKind.OracleClient Then
        m_Provider = "ORAOLEDB"
    Else
        ADOHelpers.TryGetAttribute(m_Provider, connectionString, "Provider")
    End If
    If IsSqlServerConnection() Then
        m_DefaultDatabase = "master"
        ADOHelpers.TryGetAttribute(m_DefaultDatabase, connectionString, "Database", "Initial Catalog")
    ElseIf IsOracleConnection() Then
    End If
End Sub

Public Property DefaultDatabase As String
    Get
        Call ADOTrace.TraceMethod(Me)
        ' Raises when closed, so in practice the value comes from Connection.Database.
        RaiseErrorIfClosed()
        If IsOpen() Then Return Connection.Database Else Return m_DefaultDatabase
    End Get
    Set(ByVal value As String)
        Call ADOTrace.TraceMethod(Me, value)
        RaiseErrorIfClosed()
        value = ADOHelpers.FixNullString(value)
        ' Only SQL Server can switch database. A ChangeDatabase failure is re-raised as
        ' InvalidValue with the original exception attached, and m_DefaultDatabase keeps its old
        ' value. Other providers raise ReadOnlyValueNotSet.
        If IsSqlServerConnection() Then
            Try
                Connection.ChangeDatabase(value)
                m_DefaultDatabase = value
            Catch ex As Exception
                Call ADOException.InvalidValue(ex)
            End Try
        Else
            Call ADOException.ReadOnlyValueNotSet()
        End If
    End Set
End Property
Private m_DefaultDatabase As String

Public Property Provider As String
    Get
        Call ADOTrace.TraceMethodReturn(Me, m_Provider)
        Return m_Provider
    End Get
    Set(ByVal value As String)
        Call ADOTrace.TraceMethod(Me, value)
        ' Only settable while closed, and null or empty is rejected. The next ConnectionString
        ' assignment or successful open overwrites it through ExtractConnectionStringAttributes.
        RaiseErrorIfOpen()
        If String.IsNullOrEmpty(value) Then ADOException.WrongArgument()
        m_Provider = value
    End Set
End Property
Private m_Provider As String = "MSDASQL"

Public Property Mode As ADOConnectModeEnum
    Get
        Call ADOTrace.TraceMethodReturn(Me, m_Mode)
        Return m_Mode
    End Get
    Set(ByVal value As ADOConnectModeEnum)
        Call ADOTrace.TraceMethod(Me, value)
        ' Settable only while closed. The ConnectionString setter resets it to adModeUnknown, and
        ' Open fills it in for Access connections.
        RaiseErrorIfOpen()
        ADOHelpers.CheckEnumValue(value)
        m_Mode = value
    End Set
End Property
Private m_Mode As ADOConnectModeEnum = ADOConnectModeEnum.adModeUnknown

Public ReadOnly Property State As Integer
    Get
        Call ADOTrace.TraceMethodReturn(Me, Connection.State)
        ' Casts the ConnectionState flags straight to Integer, for example 0 when Closed and 1
        ' when Open.
        Return CInt(Connection.State)
    End Get
End Property

Public ReadOnly Property Version As String
    Get
        Call ADOTrace.TraceMethodReturn(Me, DefaultVersion)
        Return DefaultVersion
    End Get
End Property

''' <summary>
''' Bits &amp;H20000 and &amp;H40000 make CommitTrans and RollbackTrans start a new transaction at
''' once; no other bits are read here.
''' </summary>
Public Property Attributes As Integer
    Get
        Call ADOTrace.TraceMethodReturn(Me, m_Attributes)
        Return m_Attributes
    End Get
    Set(ByVal value As Integer)
        Call ADOTrace.TraceMethod(Me, value)
        m_Attributes = value
    End Set
End Property
Private m_Attributes As Integer = 0

''' <summary>
''' Fills the ADO Properties collection from the current ConnectionString. That is the live string
''' while open and the stored one while closed. A common set is added first, then entries specific
''' to Access or SQL Server.
''' </summary>
Protected Friend Overrides Sub RefreshProperties(ByVal properties As ADOProperties)
    properties.Add("User ID", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("User ID"))
    properties.Add("Password", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Password"))
    properties.Add("Data Source", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Data Source"))
    properties.Add("Extended Properties", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Extended Properties"))
    properties.Add("Window Handle", ADODataTypeEnum.adInteger, &H601, 0)
    properties.Add("Prompt", ADODataTypeEnum.adSmallInt, &H601, 4)
    properties.Add("Persist Security Info", ADODataTypeEnum.adBoolean, &H601, GetConnectionAttribute("Persist Security Info"))
    Dim localeIdentifier As Integer = &H409
    properties.Add("Locale Identifier", ADODataTypeEnum.adInteger, &H601, localeIdentifier)

    ' Access is tested first, so an Access provider never gets the SQL Server entries; an Oracle
    ' connection gets only the common set.
    If IsAccessConnection() Then
        properties.Add("Cache Authentication", ADODataTypeEnum.adBoolean, &H201, True)
        properties.Add("Encrypt Password", ADODataTypeEnum.adBoolean, &H201, False)
        properties.Add("Mask Password", ADODataTypeEnum.adBoolean, &H201, False)
        properties.Add("Mode", ADODataTypeEnum.adInteger, &H601, CInt(Mode))
        properties.Add("OLE DB Services", ADODataTypeEnum.adInteger, &H601, -6)

        properties.Add("Jet OLEDB:System database", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Jet OLEDB:System database"))
        properties.Add("Jet OLEDB:Registry Path", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Jet OLEDB:Registry Path"))
        properties.Add("Jet OLEDB:Database Password", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Jet OLEDB:Database Password"))

        properties.Add("Jet OLEDB:Engine Type", ADODataTypeEnum.adInteger, &H601, 0)
        properties.Add("Jet OLEDB:Database Locking Mode", ADODataTypeEnum.adInteger, &H601, 1)
        properties.Add("Jet OLEDB:Global Partial Bulk Ops", ADODataTypeEnum.adInteger, &H601, 2)
        properties.Add("Jet OLEDB:Global Bulk Transactions", ADODataTypeEnum.adBSTR, &H601, 1I)
        properties.Add("Jet OLEDB:New Database Password", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Jet OLEDB:New Database Password"))
        properties.Add("Jet OLEDB:Create System Database", ADODataTypeEnum.adBoolean, &H601, False)
        properties.Add("Jet OLEDB:Encrypt Database", ADODataTypeEnum.adBoolean, &H601, False)
        properties.Add("Jet OLEDB:Don't Copy Locale on Compact", ADODataTypeEnum.adBoolean, &H601, False)
        properties.Add("Jet OLEDB:SFP", ADODataTypeEnum.adBoolean, &H601, False)
        properties.Add("Jet OLEDB:Compact Reclaimed Space Amount", ADODataTypeEnum.adInteger, &H601, 0)

    ElseIf IsSqlServerConnection() Then
        properties.Add("Integrated Security", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Integrated Security"))
        properties.Add("Initial Catalog", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Initial Catalog", "Database"))
        ' Reflects the ConnectionTimeout property, so it is the provider's live value while open.
        properties.Add("Connect Timeout", ADODataTypeEnum.adInteger, &H601, ConnectionTimeout)
        properties.Add("General Timeout", ADODataTypeEnum.adInteger, &H601, 0)
        properties.Add("OLE DB Services", ADODataTypeEnum.adInteger, &H601, -5)

        properties.Add("Current Language", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Current Language"))
        properties.Add("Network Address", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Network Address"))
        properties.Add("Network Library", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Network Library"))
        ' Missing attributes fall back to the given strings: "1" here, "4096" for Packet Size, and
        ' the machine name for Workstation ID.
        properties.Add("Use Procedure for Prepare", ADODataTypeEnum.adInteger, &H601, GetConnectionAttribute("Use Procedure for Prepare", Nothing, "1"))

        properties.Add("Auto Translate", ADODataTypeEnum.adBoolean, &H601, True)
        properties.Add("Packet Size", ADODataTypeEnum.adInteger, &H601, GetConnectionAttribute("Packet Size", Nothing, "4096"))
        properties.Add("Workstation ID", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Workstation ID", Nothing, Environment.MachineName))
        properties.Add("Initial File Name", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Initial File Name"))
        properties.Add("Use Encryption for Data", ADODataTypeEnum.adBoolean, &H601, False)
        properties.Add("Replication server name connect option", ADODataTypeEnum.adBSTR, &H601, GetConnectionAttribute("Replication server name connect option"))
        properties.Add("Tag with column collation when possible", ADODataTypeEnum.adBoolean, &H601, False)

    ElseIf IsOracleConnection() Then

    End If
End Sub

#End Region

#Region "Methods"

Public Sub Open(Optional ByVal connectionString As String = Nothing,
                Optional ByVal userID As String = Nothing,
                Optional ByVal password As String = Nothing,
                Optional ByVal options As Integer = -1)
    ' The password is traced only as "****" when supplied.
    Call ADOTrace.TraceMethod(Me, connectionString, userID, If(password Is Nothing, Nothing, "****"), options)
    RaiseErrorIfOpen()

    ' Cleared so the provider checks below evaluate the string being opened rather than whatever
    ' was cached earlier.
    m_IsSqlServerConnection = Nothing
    m_IsOdbcConnection = Nothing
    m_IsAccessConnection = Nothing
    m_IsOracleConnection = Nothing

    ' Only Nothing falls back to the ConnectionString property; an explicitly passed "" is used as
    ' is.
    If connectionString Is Nothing Then connectionString = Me.ConnectionString

    ' A string that reEqualOrSemicolon does not match is treated as a bare name: with Odbc "Sales"
    ' becomes "DSN=Sales", with OleDb it becomes "Data Source=Sales", and SqlClient leaves it
    ' unchanged.
    If Not String.IsNullOrEmpty(connectionString) AndAlso Not ADOHelpers.reEqualOrSemicolon.IsMatch(connectionString) Then
        If LibraryKind = ADOLibraryKind.Odbc Then
            connectionString = "DSN=" & connectionString
        ElseIf LibraryKind = ADOLibraryKind.OleDb Then
            connectionString = "Data Source=" & connectionString
        End If
    End If

    'Access: Change mode if needed.
    Dim oldMode As String = ADOHelpers.FixNullString(ADOHelpers.GetAttribute(connectionString, "Mode"))
    'raise will connect.
    Dim adStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
    ' WillConnect handlers get the string, credentials and options ByRef, so everything after this
    ' uses their edits. oldMode, read just before, shows whether a handler changed the Mode
    ' attribute. A cancel from a handler raises out of Open here.
    OnWillConnect(connectionString, userID, password, options, adStatus, Me)
    Dim newMode As String = ADOHelpers.FixNullString(ADOHelpers.GetAttribute(connectionString, "Mode"))
    If IsAccessConnection(connectionString) Then
        ' When Mode is still 0 or a handler changed the attribute, the string wins and is mapped
        ' into m_Mode. For example "ReadWrite" gives adModeReadWrite, and an absent or unknown
        ' value gives adModeShareDenyNone. Otherwise the explicitly set Mode property wins and is
        ' written into the string.
        If Mode = 0 OrElse (newMode <> oldMode) Then   '(only if not set from connection string)
            Select Case newMode.ToLower
                Case "read"
                    m_Mode = ADOConnectModeEnum.adModeRead
                Case "readwrite"
                    m_Mode = ADOConnectModeEnum.adModeReadWrite
                Case "share deny write"
                    m_Mode = ADOConnectModeEnum.adModeShareDenyWrite
                Case "share deny read|share deny write"
                    m_Mode = ADOConnectModeEnum.adModeShareExclusive
                Case Else   '"share deny none" (default)
                    m_Mode = ADOConnectModeEnum.adModeShareDenyNone
            End Select
        Else
            Dim newModeValue As String = ""
            Select Case Mode
                Case ADOConnectModeEnum.adModeRead : newModeValue = "Read"
                Case ADOConnectModeEnum.adModeWrite : newModeValue = "Share Deny None"
                Case ADOConnectModeEnum.adModeReadWrite : newModeValue = "ReadWrite"
                Case ADOConnectModeEnum.adModeShareDenyRead : newModeValue = "Share Deny None"
                Case ADOConnectModeEnum.adModeShareDenyWrite : newModeValue = "Share Deny Write"
                Case ADOConnectModeEnum.adModeShareExclusive : newModeValue = "Share Deny Read|Share Deny Write"
                Case ADOConnectModeEnum.adModeShareDenyNone : newModeValue = "Share Deny None"
            End Select
            ' Mode values not listed above leave newModeValue empty, and the string's Mode
            ' attribute is then left untouched.
            If newModeValue.Length > 0 Then
                ADOHelpers.SetAttribute(connectionString, "Mode", newModeValue)
            End If
        End If
    End If

    'Original connection string here.
    Dim connectionStringOriginal As String = connectionString
    ' connectionStringOriginal, taken just above, includes any Mode change but no credentials; it
    ' becomes the stored ConnectionString below.
    If userID IsNot Nothing Then
        ADOHelpers.SetAttribute(connectionString, "User ID", userID)
    End If
    If password IsNot Nothing Then
        ' FILEDSN strings get the password as Pwd, and only when the text has no "PWD="
        ' (case-sensitive). All other strings get a Password attribute.
        If Not connectionString.ToUpper.StartsWith("FILEDSN") Then
            ADOHelpers.SetAttribute(connectionString, "Password", password)
        ElseIf Not connectionString.Contains("PWD=") Then
            ADOHelpers.SetAttribute(connectionString, "Pwd", password)
        End If
    End If

    ' The optional default of -1 becomes 0, so bit 16 is clear and the open runs synchronously.
    If options = -1 Then
        options = 0
    End If

    ' The service connection uses the full string with credentials. For Access it is switched to
    ' Mode=Read; when the string asks for Share Deny Read, DontUseServiceConnection makes
    ' ServiceConnection return this connection instead.
    ServiceConnectionString = connectionString
    DontUseServiceConnection = False
    If IsAccessConnection(connectionString) Then
        If ADOHelpers.FixNullString(ADOHelpers.GetAttribute(ServiceConnectionString, "Mode")).Contains("Share Deny Read") Then
            DontUseServiceConnection = True
        Else
            ADOHelpers.SetAttribute(ServiceConnectionString, "Mode", "Read")
        End If
    End If

    Try
        ' Assigning the string makes the ADO.NET connection parse it, so malformed strings and
        ' unknown providers can fail here; ProcessOpenExceptions turns them into ADO errors.
        Connection.ConnectionString = connectionString
    Catch ex As Exception
        Call ProcessOpenExceptions(ex)
    End Try

    ' The stored string is rebuilt from connectionStringOriginal. If a password was given for a
    ' non-FILEDSN string, Password is blanked. Otherwise, when the text has no "PWD=", Pwd is
    ' blanked. In any other case m_ConnectionString is left as it was.
    If password IsNot Nothing AndAlso Not connectionString.ToUpper.StartsWith("FILEDSN") Then
        m_ConnectionString = ADOHelpers.SetAttribute(connectionStringOriginal, "Password", "")
    ElseIf Not connectionString.Contains("PWD=") Then
        m_ConnectionString = ADOHelpers.SetAttribute(connectionStringOriginal, "Pwd", "")
    End If

    ' With bit 16 set, OpenCore runs on a new thread with the boxed status and Open returns at
    ' once. Until OnConnectComplete clears OpenThread, RaiseErrorIfOpen and RaiseErrorIfClosed
    ' report an asynchronous connect in progress.
    If (options And 16) = 0 Then
        Call OpenCore(adStatus)
    Else
        OpenThread = New Threading.Thread(AddressOf OpenCore)
        OpenThread.Start(adStatus)
    End If
End Sub

Private OpenThread As Threading.Thread
Private Sub OpenCore(ByVal args As Object)
    ' args is the boxed ADOEventStatusEnum that Open passes, both directly and through
    ' Thread.Start.
    Dim adStatus As ADOEventStatusEnum = CType(CInt(args), ADOEventStatusEnum)

    Try
        Connection.Open()

        ' SQL Server sessions get SET LANGUAGE 'English' inside the current transaction, if any.
        ' InfoMessage handling is suppressed meanwhile, and the Finally clears the flag even if
        ' the command fails.
        If IsSqlServerConnection() Then
            Dim cmd As Data.Common.DbCommand = CreateEnrollCommand("SET LANGUAGE 'English'")
            Try
                IgnoreInfoMessageEvents = True
                cmd.ExecuteNonQuery()
            Finally
                IgnoreInfoMessageEvents = False
            End Try
        End If

        ' Rereads Provider and DefaultDatabase from the provider's live string now that the
        ' connection is open.
        ExtractConnectionStringAttributes(Connection.ConnectionString)
        OnConnectComplete(Nothing, adStatus, Me)

    Catch ex As Threading.ThreadAbortException
        ' Reached when Cancel aborts a background open: ConnectComplete still fires, with the
        ' status passed from Open.
        OnConnectComplete(Nothing, adStatus, Me)

    Catch ex As Exception
        ' Read before OnConnectComplete, which sets OpenThread to Nothing; read afterwards, every
        ' failure would look synchronous. Background failures are reported only through the event.
        Dim syncCall As Boolean = OpenThread Is Nothing
        Dim adError As New ADOError(ex)
        OnConnectComplete(adError, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
        If syncCall Then 'Sync call
            Call ProcessOpenExceptions(ex)
        End If
    End Try
End Sub

''' <summary>
''' A provider-not-registered message is mapped to error 3706. Anything else is raised as the
''' generic error -2147467259 with the provider's message, as ADO reports a failed open.
''' </summary>
Private Sub ProcessOpenExceptions(ByVal ex As Exception)
    If TypeOf ex Is InvalidOperationException AndAlso ex.Message.Contains(" provider is not registered on the local machine") Then
        ADOException.Raise(3706, Nothing, ex)
    Else
        ADOException.Raise(-2147467259, ex.Message, ex)
    End If
End Sub

''' <summary>
''' BeginTrans pushes and CommitTrans or RollbackTrans pop, so Count is the current nesting level;
''' Close refuses to run while it is non-zero.
''' </summary>
Protected Friend Transactions As New Stack(Of Data.Common.DbTransaction)

Public Function BeginTrans() As Integer
    Call ADOTrace.TraceMethod(Me)
    RaiseErrorIfClosed()

    ' SQL Server refuses a nested BeginTrans: BeginTransComplete fires with an error first, then
    ' the error is raised.
    If IsSqlServerConnection() AndAlso Transactions.Count > 0 Then
        Dim adError As New ADOError(-2147168237, "", "")
        OnBeginTransComplete(1, adError, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
        ADOException.Raise(-2147168237, Nothing, Nothing)
    End If

    Dim isoLevel As Data.IsolationLevel = CType(IsolationLevel, Data.IsolationLevel)
    Try
        Dim tran As Data.Common.DbTransaction = Connection.BeginTransaction(isoLevel)
        Transactions.Push(tran)
        ' Returns the new nesting level, for example 1 for the first transaction. On failure the
        ' event reports Count + 1, the level that was attempted.
        OnBeginTransComplete(Transactions.Count, Nothing, ADOEventStatusEnum.adStatusOK, Me)
        Return Transactions.Count
    Catch ex As Exception
        Dim adError As New ADOError(ex)
        OnBeginTransComplete(Transactions.Count + 1, adError, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
        Throw
    End Try
End Function

Public Sub CommitTrans()
    Call ADOTrace.TraceMethod(Me)
    RaiseErrorIfClosed()

    If Transactions.Count = 0 Then
        Dim adError As New ADOError(-2147168242, "", "")
        OnCommitTransComplete(adError, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
        ADOException.Raise(-2147168242, Nothing, Nothing)
    End If

    Try
        ' The transaction is popped before Commit runs, so a failing commit still removes it from
        ' the stack before the exception is rethrown.
        Transactions.Pop().Commit()
        OnCommitTransComplete(Nothing, ADOEventStatusEnum.adStatusOK, Me)
    Catch ex As Exception
        Dim adError As New ADOError(ex)
        OnCommitTransComplete(adError, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
        Throw
    End Try

    ' With this Attributes bit set, a new transaction starts at once, so the nesting level stays
    ' where it was before the commit.
    If (Attributes And &H20000) <> 0 Then
        BeginTrans()
    End If
End Sub

Public Sub RollbackTrans()
    Call ADOTrace.TraceMethod(Me)
    RaiseErrorIfClosed()

    If Transactions.Count = 0 Then
        Dim adError As New ADOError(-2147168242, "", "")
        OnRollbackTransComplete(adError, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
        ADOException.Raise(-2147168242, Nothing, Nothing)
    End If

    Try
        ' Same pop-before-call order as CommitTrans; a failing rollback also leaves the stack one
        ' level shorter.
        Transactions.Pop().Rollback()
        OnRollbackTransComplete(Nothing, ADOEventStatusEnum.adStatusOK, Me)
    Catch ex As Exception
        Dim adError As New ADOError(ex)
        OnRollbackTransComplete(adError, ADOEventStatusEnum.adStatusErrorsOccurred, Me)
        Throw
    End Try

    ' With this Attributes bit set, the rolled-back level is replaced by a new transaction.
    If (Attributes And &H40000) <> 0 Then
        BeginTrans()
    End If
End Sub

Public Sub Close()
    Call ADOTrace.TraceMethod(Me)
    RaiseErrorIfClosed()

    If Transactions.Count > 0 Then ADOException.ConnectionCantBeClosedWhileInTransaction()

    ' During AppDomain unload finalization the state checks still run, but nothing is closed or
    ' reset.
    If Not AppDomain.CurrentDomain.IsFinalizingForUnload() Then
        'All Recordsets on this Connection are closed and default attribute values are restored.
        Dim recordsets As WeakReference() = ChildRecordsetsWR.ToArray()
        For Each wr As WeakReference In recordsets
            Dim rs As ADORecordset = TryCast(wr.Target, ADORecordset)
            If rs IsNot Nothing AndAlso rs.IsOpen() Then
                rs.Close()
            End If
        Next
        ChildRecordsetsWR.Clear()

        ' Closing raises Disconnect through Connection_StateChange. The service connection is
        ' closed and dropped so the next ServiceConnection access builds a new one.
        Connection.Close()
        If m_ServiceConnection IsNot Nothing Then
            m_ServiceConnection.Close()
            m_ServiceConnection = Nothing
        End If
        m_IsSqlServerConnection = Nothing
        m_IsOdbcConnection = Nothing
        m_IsAccessConnection = Nothing
        m_IsOracleConnection = Nothing

        ' Restores the string last assigned through the property, without Open's credential merge.
        ' This must come after Connection.Close, since the setter raises while the connection is
        ' open.
        ConnectionString = SaveConnectionString
    End If
End Sub

Public Sub Cancel()
    Call ADOTrace.TraceMethod(Me)
    ' Aborts a pending background open; OpenCore catches the ThreadAbortException and still raises
    ' ConnectComplete.
    ADOHelpers.AbortThread(OpenThread)
End Sub

Public Function Execute(ByVal commandText As String,
                        Optional ByRef recordsAffected As Object = Nothing,
                        Optional ByVal options As Integer = -1) As ADORecordset
    Call ADOTrace.TraceMethod(Me, commandText, recordsAffected, options)
    RaiseErrorIfClosed()

    ' A temporary ADOCommand carries this connection's synchronizing object, command timeout and
    ' IgnoreDataSchema, and performs the actual execution.
    Dim cmd As New ADOCommand(LibraryKind)
    Try
        cmd.ActiveConnection = Me

        cmd.SynchronizingObject = SynchronizingObject
        cmd.CommandTimeout = CommandTimeout
        cmd.CommandText = commandText
        cmd.IgnoreDataSchema = IgnoreDataSchema

        Return cmd.Execute(recordsAffected, Nothing, options)

    Catch ex As Exception
        ' A failure calls Cancel, which aborts any background open thread, and then rethrows the
        ' original exception.
        Call Cancel()
        Throw

    Finally
        ' The command is disposed only when it did not start its own ExecuteThread, since a
        ' running execution still uses it.
        If cmd.ExecuteThread Is Nothing Then cmd.Dispose()
    End Try
End Function

Friend ExecuteThread As Threading.Thread
Private Sub ExecuteCore(ByVal args As Object)
    Dim argsArray() As Object = CType(args, Object())
    Dim cmd As ADOCommand = CType(argsArray(0), ADOCommand)
    Dim recordsAffected As Object = argsArray(1)
    Dim options As Integer = CInt(argsArray(2))
    Dim rs As ADORecordset = TryCast(argsArray(3), ADORecordset)
    Dim adStatus As ADOEventStatusEnum = CType(CInt(argsArray(4)), ADOEventStatusEnum)

    Dim recordsAffectedCount As Integer = -1
    Try
        rs = cmd.Execute(recordsAffected, Nothing, options)
        If recordsAffected IsNot Nothing Then
            Integer.TryParse(recordsAffected.ToString, recordsAffectedCount)
        End If

    Catch ex As Threading.ThreadAbortException
    Catch ex As Exception
        Dim adError = New ADOError(ex)
        If ExecuteThread Is Nothing Then
            Call ProcessExecuteExceptions(ex)
        End If
    End Try
    argsArray(1) = recordsAffectedCount
    argsArray(3) = rs
End Sub

Private Sub ProcessExecuteExceptions(ByVal ex As Exception)
    Throw ex
End Sub

Public Function OpenSchema(ByVal schema As ADOSchemaEnum,
                           Optional ByVal restrictions As Object = Nothing,
                           Optional ByVal schemaID As Object = Nothing) As ADORecordset
    Call ADOTrace.TraceMethod(Me, schema, restrictions, schemaID)

    Dim colName As String = Nothing
    ' Maps the ADO schema enum to ADO.NET GetSchema collection names. An unmapped value leaves
    ' colName Nothing, and the string overload then raises WrongArgument.
    Select Case schema
        Case ADOSchemaEnum.adSchemaCatalogs : colName = "Catalogs"
        Case ADOSchemaEnum.adSchemaTables : colName = "Tables"
        Case ADOSchemaEnum.adSchemaColumns : colName = "Columns"
        Case ADOSchemaEnum.adSchemaProcedures : colName = "Procedures"
        Case ADOSchemaEnum.adSchemaProcedureParameters : colName = "ProcedureParameters"
        Case ADOSchemaEnum.adSchemaIndexes : colName = "Indexes"
        Case ADOSchemaEnum.adSchemaViews : colName = "Views"
        Case ADOSchemaEnum.adSchemaViewColumnUsage : colName = "ViewColumns"
        Case ADOSchemaEnum.adSchemaForeignKeys : colName = "ForeignKeys"
        Case ADOSchemaEnum.adSchemaKeyColumnUsage : colName = "IndexColumns"
    End Select
    Return OpenSchema(colName, restrictions, schemaID)
End Function

Public Function OpenSchema(ByVal schema As Integer,
                           Optional ByVal restrictions As Object = Nothing,
                           Optional ByVal schemaID As Object = Nothing) As ADORecordset
    Return OpenSchema(CType(schema, ADOSchemaEnum), restrictions, schemaID)
End Function

Public Function OpenSchema(ByVal colName As String,
                           Optional ByVal restrictions As Object = Nothing,
                           Optional ByVal schemaID As Object = Nothing) As ADORecordset
    If String.IsNullOrEmpty(colName) Then
        ADOException.WrongArgument()
    End If
    ' A provider-specific schemaID is not supported and is rejected whenever one is passed.
    If schemaID IsNot Nothing Then
        ADOException.WrongArgument()
    End If
    Dim restrArray() As String = Nothing
    ' Restrictions arrive as a VB6 variant and are unwrapped; a non-array value raises. Elements
    ' are converted with ToString and Nothing elements stay Nothing, so {Nothing, "dbo", "Orders"}
    ' becomes the same three strings.
    If restrictions IsNot Nothing AndAlso Not VB6VariantMethods.IsMissing6(restrictions) Then
        restrictions = VB6VariantMethods.GetVB6VariantValue(restrictions)
        Dim arr As Array = TryCast(restrictions, Array)
        If arr Is Nothing Then ADOException.WrongArgument()
        ReDim restrArray(0 To arr.Length - 1)
        For k As Integer = 0 To arr.Length - 1
            If arr.GetValue(k) IsNot Nothing Then restrArray(k) = arr.GetValue(k).ToString()
        Next
    End If

    ' The result is a client-side, read-only, static recordset whose DataTable is assigned
    ' directly from the schema query.
    Dim rs As New ADORecordset
    rs.CursorLocation = ADOCursorLocationEnum.adUseClient
    rs.LockType = ADOLockTypeEnum.adLockReadOnly
    rs.CursorType = ADOCursorTypeEnum.adOpenStatic

    Try
        If restrArray IsNot Nothing Then
            rs.DataTable = Connection.GetSchema(colName, restrArray)
        Else
            rs.DataTable = Connection.GetSchema(colName)
        End If

    Catch ex As ArgumentException When ex.Message.StartsWith("The requested collection")
        ' GetSchema rejects unknown collection names with this message, and the error is reported
        ' as the provider being unable to perform the operation.
        ADOException.ProviderUnableToPerformOperation()
    Catch ex As ArgumentNullException When colName = "Tables" AndAlso TypeOf Connection Is Data.Odbc.OdbcConnection
        ' Mono's System.Data.Odbc lacks the metadata its GetSchema reads: the server's
        ' INFORMATION_SCHEMA.TABLES gives the Tables collection (catalog, schema, name).
        Using cmd = CreateEnrollCommand("SELECT TABLE_CATALOG AS TABLE_CAT, TABLE_SCHEMA AS TABLE_SCHEM, TABLE_NAME, TABLE_TYPE, NULL AS REMARKS FROM INFORMATION_SCHEMA.TABLES WHERE (? = '' OR TABLE_CATALOG = ?) AND (? = '' OR TABLE_SCHEMA = ?) AND (? = '' OR TABLE_NAME = ?)")
            ' Six positional markers are filled in pairs: k = 0,1 take restriction 0 (catalog),
            ' 2,3 take restriction 1 (schema), and 4,5 take restriction 2 (name). A missing or
            ' Nothing restriction becomes "", which makes "? = ''" true and disables that filter;
            ' {Nothing, "dbo"} filters on schema only.
            For k As Integer = 0 To 5
                cmd.Parameters.Add(New Data.Odbc.OdbcParameter With {.Value = If(restrArray IsNot Nothing AndAlso k \ 2 < restrArray.Length AndAlso restrArray(k \ 2) IsNot Nothing, restrArray(k \ 2), "")})
            Next
            ' The table is named after the collection and filled from the reader, so the recordset
            ' looks like the GetSchema result for the rest of the code.
            rs.DataTable = New Data.DataTable(colName)
            Using r = cmd.ExecuteReader()
                rs.DataTable.Load(r)
            End Using
        End Using
    End Try
    Return rs
End Function

#End Region

#Region "Events"

'WillConnect, ConnectComplete, Disconnect
'BeginTransComplete, CommitTransComplete, RollbackTransComplete
'ExecuteComplete, InfoMessage

Public Event WillConnect As ADOWillConnectEventHandler

''' <summary>
''' When a handler sets adStatusCancel, the status becomes adStatusErrorsOccurred and
''' ConnectComplete fires with a canceled error. CanceledByUser is then raised, so Open stops before
''' assigning the string to the ADO.NET connection.
''' </summary>
Protected Overridable Sub OnWillConnect(ByRef connectionString As String,
                              ByRef userId As String,
                              ByRef password As String,
                              ByRef options As Integer,
                              ByRef adStatus As ADOEventStatusEnum,
                              ByRef pConnection As ADOConnection)
    If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub
    'WillConnect Event raised here.
    RaiseEvent WillConnect(connectionString, userId, password, options, adStatus, pConnection)
    If adStatus = ADOEventStatusEnum.adStatusCancel Then
        adStatus = ADOEventStatusEnum.adStatusErrorsOccurred
        'ConnectComplete Event raised here.
        Call OnConnectComplete(ADOException.CreateCanceledError(), adStatus, pConnection)
        ADOException.CanceledByUser()
    End If
End Sub

Public Event ConnectComplete As ADOConnectionEventHandler

''' <summary>
''' OpenThread is cleared first, even for unwanted events, so the state checks stop reporting an
''' asynchronous connect. Off the synchronizing object's thread, Invoke reruns this method on that
''' thread, where InvokeRequired is false and the event is raised.
''' </summary>
Protected Overridable Sub OnConnectComplete(ByVal pError As ADOError,
                                            ByRef adStatus As ADOEventStatusEnum,
                                            ByVal pConnection As ADOConnection)
    OpenThread = Nothing
    If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub

    If UseSynchronizingObject() Then
        Dim args() As Object = New Object() {pError, adStatus, pConnection}
        SynchronizingObject.Invoke(New ADOConnectionEventHandler(AddressOf OnConnectComplete), args)
        Exit Sub
    End If

    'ConnectComplete Event raised here.
    RaiseEvent ConnectComplete(pError, adStatus, pConnection)
End Sub

Public Event Disconnect As ADODisconnectEventHandler

''' <summary>
''' Disconnect is always raised with adStatusOK, whatever status was passed in, unless that status
''' is adStatusUnwantedEvent.
''' </summary>
Protected Overridable Sub OnDisconnect(ByRef adStatus As ADOEventStatusEnum,
                                       ByVal pConnection As ADOConnection)
    If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub
    'Disconnect Event raised here.
    RaiseEvent Disconnect(ADOEventStatusEnum.adStatusOK, pConnection)
End Sub

Public Event BeginTransComplete As ADOBeginTransCompleteEventHandler

Protected Friend Sub OnBeginTransComplete(ByVal transactionLevel As Integer,
                                          ByVal pError As ADOError,
                                          ByRef adStatus As ADOEventStatusEnum,
                                          ByVal pConnection As ADOConnection)
    If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub
    'BeginTransComplete Event raised here.
    RaiseEvent BeginTransComplete(transactionLevel, pError, adStatus, pConnection)
End Sub

Public Event CommitTransComplete As ADOConnectionEventHandler

Protected Friend Sub OnCommitTransComplete(ByVal pError As ADOError,
                                           ByRef adStatus As ADOEventStatusEnum,
                                           ByVal pConnection As ADOConnection)
    If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub
    'CommitTransComplete Event raised here.
    RaiseEvent CommitTransComplete(pError, adStatus, pConnection)
End Sub

Public Event RollbackTransComplete As ADOConnectionEventHandler

Protected Friend Sub OnRollbackTransComplete(ByVal pError As ADOError,
                                             ByRef adStatus As ADOEventStatusEnum,
                                             ByVal pConnection As ADOConnection)
    If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub
    'RollbackTransComplete Event raised here.
    RaiseEvent RollbackTransComplete(pError, adStatus, pConnection)
End Sub

Public Event ExecuteComplete As ADOExecuteCompleteEventHandler

Public Event InfoMessage As ADOConnectionEventHandler

Protected Friend Overridable Sub OnInfoMessage(ByVal pError As ADOError,
                                            ByRef adStatus As ADOEventStatusEnum,
                                            ByVal pConnection As ADOConnection)
    If adStatus = ADOEventStatusEnum.adStatusUnwantedEvent Then Exit Sub
    'InfoMessage Event raised here.
    RaiseEvent InfoMessage(pError, adStatus, pConnection)
End Sub

''' <summary>
''' Reports the first entry in Errors as the event's error, with adStatusErrorsOccurred when the
''' collection is non-empty and adStatusOK otherwise.
''' </summary>
Protected Friend Overridable Sub OnInfoMessage()
    Dim adStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
    Dim adError As ADOError = Nothing
    If Errors.Count > 0 Then adError = Errors(0) : adStatus = ADOEventStatusEnum.adStatusErrorsOccurred
    Call OnInfoMessage(adError, adStatus, Me)
End Sub

''' <summary>
''' Fires Disconnect only on a transition into Closed from any other state, not on repeated Closed
''' notifications.
''' </summary>
Private Sub Connection_StateChange(ByVal sender As Object, ByVal e As Data.StateChangeEventArgs)
    'Disconnect Event
    If e.OriginalState <> ConnectionState.Closed AndAlso e.CurrentState = ConnectionState.Closed Then
        Dim adStatus As ADOEventStatusEnum = ADOEventStatusEnum.adStatusOK
        Call OnDisconnect(adStatus, Me)
    End If
End Sub

''' <summary>
''' Suppressed while OpenCore runs SET LANGUAGE. Errors is cleared only when
''' ADOConfig.ClearErrorsOnInfoMessage is set; otherwise new entries are appended, and OnInfoMessage
''' still reports Errors(0), which may be an older message.
''' </summary>
Private Sub ODBCConnection_InfoMessage(ByVal sender As Object, ByVal e As Data.Odbc.OdbcInfoMessageEventArgs)
    If Not IgnoreInfoMessageEvents Then
        If ADOConfig.ClearErrorsOnInfoMessage Then Errors.Clear()
        For Each odbcError As Data.Odbc.OdbcError In e.Errors
            Errors.Add(odbcError.NativeError, odbcError.Message, odbcError.Source)
        Next
        Call OnInfoMessage()
    End If  'If Not IgnoreInfoMessageEvents Then
End Sub
Private IgnoreInfoMessageEvents As Boolean

#End Region

''' <summary>
''' Disposes the ADO.NET connection and, when one was created, the service connection.
''' </summary>
Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Connection.Dispose()
    If m_ServiceConnection IsNot Nothing Then
        m_ServiceConnection.Dispose()
    End If
End Sub

End Class
