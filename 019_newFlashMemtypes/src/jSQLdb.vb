Imports System.Text
Imports Microsoft.SqlServer
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Owns one connection and one reusable command. The shared counters track how many of each are
''' live.
''' </summary>
Public Class jSQLdb
    Implements IDisposable
    Implements jsql
    Private cnMine As Boolean
    Public Shared cnCount As Integer
    Public Shared cmdCount As Integer
    Dim refGuid As Guid
    Public Shared lostGuid As Guid

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Called with False, it records the guid in lostGuid so an instance that was never
        ' disposed can be spotted.
        If Not Me.disposedValue Then
            If disposing Then
                If (cnMine) Then
                    Interlocked.Decrement(cnCount)
                    cn.Dispose()
                End If
                refGuid = Nothing
                Interlocked.Decrement(cmdCount)
                Cmd.Dispose()
            Else
                ' free your own state (unmanaged objects).
                ' set large fields to null.
                If refGuid <> Guid.Empty Then
                    lostGuid = refGuid
                    refGuid = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public cn As SqlClient.SqlConnection
    Public Cmd As SqlClient.SqlCommand
    Public sb As StringBuilder
    Public errors As New List(Of Exception)

    Public _myParamCount As Integer

    'constructor
    'begin a connection...
    Public Sub New(conString As String)
        If conString.IndexOf("uid=sa") > 0 AndAlso conString.IndexOf(";pwd=") < 0 Then
            conString = conString & ";pwd=YOUR_PASSWORD"
        End If
        cn = New SqlClient.SqlConnection(conString)
        ' Counted before Open so the failure path's decrement keeps the count balanced.
        Interlocked.Increment(cnCount)
        cnMine = True
        refGuid = Guid.NewGuid
        Try
            cn.Open()
            Cmd = New SqlClient.SqlCommand("", cn)
            Try
                Interlocked.Increment(cmdCount)
                sb = New StringBuilder
            Catch ex As Exception
                If Cmd IsNot Nothing Then
                    Cmd.Dispose()
                    Cmd = Nothing
                    Interlocked.Decrement(cmdCount)
                End If
                Throw
            End Try
        Catch ex As Exception
            If cn IsNot Nothing Then
                cn.Dispose() : cn = Nothing
                Interlocked.Decrement(cnCount)
            End If
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' With Nothing or an empty st, the text built by startCommand/append and its parameters are
    ''' kept. Otherwise the text is replaced and the parameters are cleared.
    ''' </summary>
    Private Function gcCmd(st As String) As SqlClient.SqlCommand
        _myParamCount = 0
        If st IsNot Nothing And st > "" Then
            sb = New StringBuilder(st)
            Cmd.Parameters.Clear()
        End If

        Cmd.CommandText = sb.ToString
        Return Cmd
    End Function
    Function doCmd(Optional st As String = Nothing) As Integer Implements jsql.doCmd
        Return gcCmd(st).ExecuteNonQuery()
    End Function
    Function doObjScalar(Optional st As String = Nothing) As Object Implements jsql.doObjScalar
        Return gcCmd(st).ExecuteScalar
    End Function
    Function doReader(Optional st As String = Nothing) As IDataReader Implements jsql.doReader
        Return gcCmd(st).ExecuteReader
    End Function

    'Start a command. Cmd.Clear the sb, then add the st to the sb
    Sub startCommand(st As String) Implements jsql.startCommand
        ' Restarts parameter numbering at @@JQZ0 for the new command.
        _myParamCount = 0
        Cmd.Parameters.Clear()
        sb = New StringBuilder(st)
    End Sub
    'add this to the SB
    Sub append(st As String) Implements jsql.append
        sb.Append(st)
    End Sub
    'Add a parameter...
    Sub addParam(name As String, value As Object) Implements jsql.addParam
        _myParamCount += 1
        Cmd.Parameters.AddWithValue(name, value)
    End Sub
    'This function adds a parameter and returns its name with a leading comma
    Function insertParam(value As Object) As String Implements jsql.insertParam

        ' The name uses the count before addParam increments it: first @@JQZ0, then @@JQZ1. A
        ' following parameter returns ",@@JQZ1".
        Dim paramName As String = "@@JQZ" & _myParamCount.ToString
        addParam(paramName, value)
        Return "," & paramName  ' This is a helper function
    End Function

    Function insertParamNoComma(value As Object) As String Implements jsql.insertParamNoComma

        Dim paramName As String = "@@JQZ" & _myParamCount.ToString
        addParam(paramName, value)
        Return paramName  ' This is a helper function, but without predecessor comma
    End Function

    'Exposes the sqlConnection
    ReadOnly Property sqlCon As SqlClient.SqlConnection Implements jsql.sqlCon
        Get
            Return cn
        End Get
    End Property

    'Gives the number of params just added. Use for enclosing composite parameters under a single sql comma (nesting)
    ReadOnly Property myParamCount As Integer Implements jsql.myParamCount
        Get
            Return _myParamCount
        End Get
    End Property

End Class
