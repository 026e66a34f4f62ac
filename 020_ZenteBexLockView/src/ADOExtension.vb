' Extension methods that run SQL text on an ADOConnection, one returning a recordset and one
' discarding results. Both first check a global testing flag and, when it is set, ignore conn and
' run on a fresh connection built from the global connection string. Otherwise they use conn
' directly when its State is 1, or open a short-lived copy that shares its connection string.
Imports DorteTia.LightODBC
Imports System.Data.SqlClient

Imports ZenteBex.LockView.DB
Imports System.Data.Odbc

Public Module ADOExtension
    '''Recommended ADOLibraryKind for Asset Management: Microsoft
    '''https://github.com/dortetia/LightODBC
    '''This is required for ADOConnection related unit tests!

    <System.Runtime.CompilerServices.Extension>
    Public Function ExecuteQuery(conn As ADOConnection, sql As String) As ADORecordset
        If ZenteBex.lvupdate.Models.ContextSQL.OrmGlobal.IsTesting Then

            Using tc As New ADOConnection(ADOLibraryKind.Microsoft, ZenteBex.lvupdate.Models.ContextSQL.OrmGlobal.ConnectionString)
                tc.Open()
                Return tc.Execute(sql)
            End Using

        End If

        ' A State of 1 is treated as already open, so the caller's connection is used as is and
        ' left open afterwards.
        If conn.State = 1 Then
            Return conn.Execute(sql)
        Else
            ' Otherwise a separate connection is built from conn's connection string, with a
            ' 300-second command timeout and a 10-second connect timeout, so conn itself is never
            ' opened or changed; the copy is disposed when the Using block ends.
            Dim c As New ADOConnection
            c.CommandTimeout = 300
            c.ConnectionTimeout = 10
            c.ConnectionString = conn.ConnectionString
            Using (c)
                c.Open()
                Return c.Execute(sql)
            End Using
        End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub ExecuteSqlNonQuery(conn As ADOConnection, sql As String)
        If ZenteBex.lvupdate.Models.ContextSQL.OrmGlobal.IsTesting Then
            ' In testing, the statement goes through a SqlClient connection, unlike ExecuteQuery,
            ' which uses an ADOConnection of Microsoft kind.
            Using gatekeeperDb As New SqlConnection(ZenteBex.lvupdate.Models.ContextSQL.OrmGlobal.ConnectionString)
                gatekeeperDb.Open()
                Using c As New SqlCommand(sql, gatekeeperDb)
                    c.ExecuteNonQuery()
                End Using
            End Using
        ElseIf conn.State = 1 Then
            ' Runs through conn's underlying ODBC connection instead of Execute, so no recordset
            ' is created.
            Using c As New OdbcCommand(sql, conn.OdbcConnection)
                c.ExecuteNonQuery()
            End Using
        Else
            Dim c As New ADOConnection
            c.CommandTimeout = 300
            c.ConnectionTimeout = 10
            c.ConnectionString = conn.ConnectionString
            Using (c)
                c.Open()
                Using cmd As New OdbcCommand(sql, c.OdbcConnection)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End If
    End Sub

End Module
