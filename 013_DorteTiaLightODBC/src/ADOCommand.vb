''' <summary>
''' A command on an ADOConnection, carried out by the provider command of the same library kind
''' (Command). The ADO text, type and timeout are handed to that command when it runs.
''' </summary>
<System.Runtime.InteropServices.ProgId("ADOLibrary.Command"), VB6Object("ADODB.Command"), ComponentModel.DefaultProperty("CommandText")>
Public Class ADOCommand
    Inherits ADOElementBase

    Friend m_Command As Common.DbCommand
    Private m_ActiveConnection As ADOConnection

    ''' <summary>
    ''' Commands run on the caller's thread; ADOConnection.Execute leaves a command with a running
    ''' thread undisposed.
    ''' </summary>
    Friend ExecuteThread As Threading.Thread

    Public Sub New()
        Me.New(ADOConfig.LibraryKind)
    End Sub

    Public Sub New(ByVal libraryKind As ADOLibraryKind)
        SetLibraryKind(libraryKind, Nothing)
        CreateNetObject(libraryKind)
    End Sub

    Protected Overrides Sub CreateNetObject(ByVal libraryKind As ADOLibraryKind)
        Select Case libraryKind
            Case ADOLibraryKind.OleDb : m_Command = New OleDb.OleDbCommand
            Case ADOLibraryKind.SqlClient : m_Command = New SqlClient.SqlCommand
            Case ADOLibraryKind.Odbc : m_Command = New Odbc.OdbcCommand
            Case Else : ADOException.UnsupportedLibraryKind()
        End Select
        MyBase.CreateNetObject(libraryKind)
    End Sub

    Public ReadOnly Property Command As Common.DbCommand
        Get
            Return m_Command
        End Get
    End Property

    Public Property ActiveConnection As ADOConnection
        Get
            Return m_ActiveConnection
        End Get
        Set(ByVal value As ADOConnection)
            ADOHelpers.CheckLibraryKind(Me, value)
            m_ActiveConnection = value
            m_Command.Connection = If(value Is Nothing, Nothing, value.Connection)
        End Set
    End Property

    Friend ReadOnly Property ADOConnection As ADOConnection
        Get
            Return m_ActiveConnection
        End Get
    End Property

    Public Property CommandText As String = ""
    Public Property CommandType As ADOCommandTypeEnum = ADOCommandTypeEnum.adCmdUnknown
    Public Property CommandTimeout As Integer = 30
    Public Property IgnoreDataSchema As Boolean = ADOConfig.IgnoreDataSchema
    Public Property SynchronizingObject As ComponentModel.ISynchronizeInvoke

    Friend Function ToADOCommandType(ByVal cmdType As Data.CommandType, ByVal text As String) As ADOCommandTypeEnum
        Select Case cmdType
            Case Data.CommandType.StoredProcedure : Return ADOCommandTypeEnum.adCmdStoredProc
            Case Data.CommandType.TableDirect : Return ADOCommandTypeEnum.adCmdTableDirect
            Case Else : Return ADOCommandTypeEnum.adCmdText
        End Select
    End Function

    ''' <summary>
    ''' Enlists the provider command in the connection's innermost open transaction.
    ''' </summary>
    Friend Sub EnsureTransaction()
        If m_ActiveConnection IsNot Nothing Then m_Command.Transaction = m_ActiveConnection.CurrentTransaction
    End Sub

    ''' <summary>
    ''' Hands text, type and timeout to the provider command. A table name becomes SELECT * FROM it.
    ''' SqlClient takes named parameters, so its '?' placeholders become @p1, @p2, ...
    ''' </summary>
    Private Sub PrepareCommand()
        If m_ActiveConnection Is Nothing Then ADOException.InvalidConnection()
        m_ActiveConnection.RaiseErrorIfClosed()
        If ADOConfig.ClearErrorsOnInfoMessage Then m_ActiveConnection.Errors.Clear()
        EnsureTransaction()
        m_Command.CommandTimeout = CommandTimeout
        Dim text As String = CommandText
        Select Case CommandType
            Case ADOCommandTypeEnum.adCmdStoredProc
                m_Command.CommandType = Data.CommandType.StoredProcedure
            Case ADOCommandTypeEnum.adCmdTable, ADOCommandTypeEnum.adCmdTableDirect
                m_Command.CommandType = Data.CommandType.Text
                text = ADOHelpers.BuildSelectStatement(text)
            Case Else
                m_Command.CommandType = Data.CommandType.Text
        End Select
        If LibraryKind = ADOLibraryKind.SqlClient AndAlso m_Command.Parameters.Count > 0 Then
            Dim placeholders() As Text.RegularExpressions.Match = ADOHelpers.FindPlaceholderMatches(text)
            For i As Integer = placeholders.Length - 1 To 0 Step -1
                Dim qm As Text.RegularExpressions.Group = placeholders(i).Groups("qm")
                text = text.Remove(qm.Index, 1).Insert(qm.Index, m_Command.Parameters(i).ParameterName)
            Next
        End If
        m_Command.CommandText = text
    End Sub

    ''' <summary>
    ''' Binds the values of Execute's parameters argument (one value or an array) to the text's
    ''' '?' placeholders in order.
    ''' </summary>
    Private Sub SetParameterValues(ByVal parameters As Object)
        m_Command.Parameters.Clear()
        parameters = ADOHelpers.GetRealValue(parameters)
        If parameters Is Nothing OrElse VB6VariantMethods.IsMissing6(parameters) Then Return
        Dim values As Array = TryCast(parameters, Array)
        If values Is Nothing Then values = New Object() {parameters}
        For i As Integer = 0 To values.Length - 1
            Dim param As Common.DbParameter = m_Command.CreateParameter()
            param.ParameterName = "@p" & (i + 1).ToString()
            Dim value As Object = ADOHelpers.GetRealValue(values.GetValue(i))
            param.Value = If(value Is Nothing, DBNull.Value, value)
            m_Command.Parameters.Add(param)
        Next
    End Sub

    ''' <summary>
    ''' A provider error fills the connection's Errors and is raised as ADO raises a failed
    ''' command: number -2147217900 with the provider's message.
    ''' </summary>
    Private Sub RaiseCommandError(ByVal ex As Common.DbException)
        If TypeOf ex Is Odbc.OdbcException Then m_ActiveConnection.Errors.FillFromDBException(ex)
        ADOException.Raise(-2147217900, ex.Message, ex)
    End Sub

    Friend Function CreateDataReader(ByVal behavior As Data.CommandBehavior) As Common.DbDataReader
        PrepareCommand()
        Try
            Return m_Command.ExecuteReader(behavior)
        Catch ex As Common.DbException
            RaiseCommandError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' An action statement (or adExecuteNoRecords) runs without a result and gives a closed
    ''' recordset, with recordsAffected set; anything else opens a read-only recordset at the
    ''' connection's cursor location.
    ''' </summary>
    Public Function Execute(Optional ByRef recordsAffected As Object = Nothing,
                            Optional ByVal parameters As Object = Nothing,
                            Optional ByVal options As Integer = -1) As ADORecordset
        ADOTrace.TraceMethod(Me, recordsAffected, parameters, options)
        SetParameterValues(parameters)
        If options = -1 Then options = 0
        If (options And ADOExecuteOptionEnum.adExecuteNoRecords) <> 0 OrElse
           ADOHelpers.EvalStatementKind(CommandText, CommandType) = SqlStatementKind.Action Then
            PrepareCommand()
            Try
                recordsAffected = m_Command.ExecuteNonQuery()
            Catch ex As Common.DbException
                RaiseCommandError(ex)
            End Try
            Return New ADORecordset(LibraryKind)
        End If
        Dim rs As New ADORecordset(LibraryKind)
        If m_ActiveConnection IsNot Nothing Then rs.CursorLocation = m_ActiveConnection.CursorLocation
        rs.Open(Me, Nothing, ADOCursorTypeEnum.adOpenForwardOnly, ADOLockTypeEnum.adLockReadOnly, options)
        Return rs
    End Function

    ''' <summary>
    ''' Execute binds input values only and there is no Parameters collection to receive output
    ''' values, so there is nothing to copy back.
    ''' </summary>
    Friend Sub CopyParameterValues()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_Command IsNot Nothing Then m_Command.Dispose()
    End Sub

End Class
