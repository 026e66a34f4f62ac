Imports System.Data.Odbc
Imports System.Text

Public Class jSQLodbc
    Implements IDisposable
    Implements jsql


   
    Private cnMine As Boolean
    Public cn As OdbcConnection
    Public Cmd As OdbcCommand
    Public sb As StringBuilder
    Public errors As New List(Of Exception)
    ' used when building command
    Public _myParamCount As Integer
    Public ReadOnly Property myParamCount As Integer Implements jsql.myParamCount
        Get
            Return _myParamCount
        End Get
    End Property
    ''' <summary>
    ''' This ODBC implementation always returns Nothing here.
    ''' </summary>
    Public ReadOnly Property sqlCon As SqlClient.SqlConnection Implements jsql.sqlCon
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Opens its own connection, which Dispose later closes.
    ''' </summary>
    Public Sub New(conString As String)
        myParams = New Dictionary(Of String, Object)
        cn = New OdbcConnection(conString)
        cnMine = True
        cn.Open()
        Cmd = New OdbcCommand("", cn)
        sb = New StringBuilder
        myParams.Clear()
        _myParamCount = 0
    End Sub
    ''' <summary>
    ''' The supplied connection is not opened or disposed by this class; the caller keeps ownership.
    ''' </summary>
    Public Sub New(theCn As OdbcConnection)
        myParams = New Dictionary(Of String, Object)
        cnMine = False
        cn = theCn
        Cmd = New OdbcCommand("", cn)
        sb = New StringBuilder
        myParams.Clear()
        _myParamCount = 0
    End Sub

    ' gets command and checks parameters
    Private Function gcCmd(st As String) As OdbcCommand

        ' if something was passed in, consider it to be the command start
        ' and clear the params
        If Not IsNothing(st) And st > "" Then
            ' Passing text discards anything appended and every parameter added so far, so text
            ' given here can only use placeholders set after this point, which means none.
            sb = New StringBuilder(st)
            myParams.Clear()
        End If
        sb.Append(" ")
        st = sb.ToString
        ' Cmd is reused by every call, so the previous command's parameters are dropped first.
        Cmd.Parameters.Clear()


        '' now do some search and replace
        Dim nsb As New StringBuilder(sb.Length)
        Dim last As Integer = 0
        Dim pos As Integer = 0
        Dim pName As String
        Do
            Dim pVal As Object = Nothing

            ' Each occurrence binds its own parameter, so a name used twice adds two parameters
            ' with the same value.
            pos = st.IndexOf("@@", pos)
            If pos < 0 Then
                nsb.Append(st.Substring(last))
                Exit Do
            End If

            ' if the next characters match a parameter, then add the successful
            ' part of the string to the output buffer
            nsb.Append(st.Substring(last, pos - last))

            ' extract the parameter name
            last = pos
            pos += 2
            ' The name ends at the first character that is not a letter or digit, e.g. "@@JQZ3,"
            ' gives "@@JQZ3".
            Do While pos < st.Length AndAlso Char.IsLetterOrDigit(st(pos))
                pos += 1
            Loop
            pName = st.Substring(last, pos - last)
            ' The lookup includes the "@@" prefix and is case-insensitive, because addParam stores
            ' upper-cased names. A placeholder with no added value throws before anything runs.
            If Not myParams.TryGetValue(pName.ToUpper, pVal) Then
                Throw New KeyNotFoundException("Parameter (" & pName & ") not set")
            End If
            nsb.Append("?")
            last = pos

            ' add the new parameter
            If TypeOf (pVal) Is String AndAlso CStr(pVal).Length > 255 Then
                ' tread strings longer than 255 as MEMO fields
                Dim pm As New OdbcParameter(pName, OdbcType.Text)
                pm.Value = pVal
                Cmd.Parameters.Add(pm)
            Else
                ' Other values get their ODBC type inferred from the value.
                Cmd.Parameters.AddWithValue(pName, pVal)
            End If
        Loop
        '' End of params search and replace

        Cmd.CommandText = nsb.ToString
        ' Builder, count and values are reset so the next command starts empty.
        sb = New StringBuilder
        _myParamCount = 0
        myParams.Clear()
        Return Cmd
    End Function

    Public Function doCmd(Optional st As String = Nothing) As Integer Implements jsql.doCmd
        Dim retval As Integer
        Dim cmd As OdbcCommand = Nothing
        cmd = gcCmd(st)

        '' execute the command and handle any failure
        Try
            retval = cmd.ExecuteNonQuery()
        Catch
            Dim fail As New StringBuilder("Failed command: " & cmd.CommandText & vbCrLf)
            For Each pm As OdbcParameter In cmd.Parameters
                fail.Append("->" & Convert.ToString(pm.Value) & vbCrLf)
            Next
            showMsg("Failed command: " & fail.ToString)
            ' Rethrows the original exception after reporting the text and values used.
            Throw
        End Try
        Return retval
    End Function


    Public Function doObjScalar(Optional st As String = Nothing) As Object Implements jsql.doObjScalar
        Dim retval As Object
        Dim cmd As OdbcCommand = Nothing
        cmd = gcCmd(st)

        '' execute the command and handle any failure
        Try
            retval = cmd.ExecuteScalar
        Catch
            Dim fail As New StringBuilder("Failed command: " & cmd.CommandText & vbCrLf)
            For Each pm As OdbcParameter In cmd.Parameters
                fail.Append("->" & Convert.ToString(pm.Value) & vbCrLf)
            Next
            showMsg("Failed scalar: " & fail.ToString)
            Throw
        End Try
        Return retval
    End Function


    Public Function doReader(Optional st As String = Nothing) As IDataReader Implements jsql.doReader
        Dim cmd As OdbcCommand = gcCmd(st)

        '' execute the command and handle any failure
        Try
            ' The open reader is handed to the caller, who must close it.
            Return cmd.ExecuteReader
        Catch
            Dim fail As New StringBuilder("Failed command: " & cmd.CommandText & vbCrLf)
            For Each pm As OdbcParameter In cmd.Parameters
                fail.Append("->" & Convert.ToString(pm.Value) & vbCrLf)
            Next
            showMsg("Failed reader: " & fail.ToString)
            Throw
        End Try
    End Function


    '----------------------------
    '----------------------------
    ' parameter functions
    '----------------------------
    Public myParams As Dictionary(Of String, Object)

    Public Sub startCommand(st As String) Implements jsql.startCommand
        _myParamCount = 0
        myParams.Clear()
        sb = New StringBuilder(st)
    End Sub

    Public Sub append(st As String) Implements jsql.append
        sb.Append(st)
    End Sub

    Public Sub addParam(name As String, value As Object) Implements jsql.addParam
        ' The count grows for every added value, including named ones, so generated names stay
        ' unique. Adding the same name twice throws from Dictionary.Add.
        _myParamCount += 1
        myParams.Add(name.ToUpper, value)
    End Sub

    Public Function insertParam(value As Object) As String Implements jsql.insertParam
        ' Names run @@JQZ0, @@JQZ1, ... For example, two calls return ",@@JQZ0" then ",@@JQZ1".
        Dim s As String = "@@JQZ" & _myParamCount.ToString
        addParam(s, value)
        ' The leading comma lets values be appended straight into a comma-separated list.
        Return "," & s
    End Function
    Public Function insertParamNoComma(value As Object) As String Implements jsql.insertParamNoComma
        Dim s As String = "@@JQZ" & _myParamCount.ToString
        addParam(s, value)
        Return s
    End Function

    '' IDisposable Implementation
    Private disposedValue As Boolean = False

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' we aren't sure whether the connection is generated fresh for this class
                ' or is supplied externally as a pass in.  The constructor variants will pre-select
                If cnMine Then
                    cn.Dispose()
                End If
                Cmd.Dispose()
            End If
        End If
        ' Set even when disposing is False, so later calls do nothing.
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
