' Database helpers that build a SQL Server connection string from per-DSN settings, read single
' values over an ADO connection, and copy two lsLocks records into stored settings. GetSqlString4
' throws on an empty or null result, and ReOrganizeSystemParams relies on that to fall back to its
' own defaults.
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports DorteTia.LightODBC
Imports DevExpress.XtraEditors
Imports ZenteBex.JColDLL
Imports ZenteBex.lvupdate
Imports ZenteBex.lvupdate.Helpers
Imports ZenteBex.Utilities.Helper
Imports System.Data.Entity.Core.EntityClient
Imports System.Data.OleDb
Imports ZenteBex.lvSysParamUtil
Imports DorteTia.VB6Library
Imports DorteTia
Imports System.Windows.Threading
Imports ZenteBex.JColDLL.JCollectionLib

Module modUpgrade

    Public Function GetSqlConnString(dsn As String) As String

        Dim scsb = New SqlConnectionStringBuilder() With {
                        .DataSource = clsSysParamUtil.GetDatabaseServer(dsn),
                        .InitialCatalog = clsSysParamUtil.GetDatabaseName(dsn)
                        }

        ' The trust setting is compared with "YES" without regard to case; any other value uses a
        ' SQL login with the stored password passed through decodeString.
        If clsSysParamUtil.GetDatabaseTrust(dsn).ToUpper() = "YES" Then
            scsb.IntegratedSecurity = True
        Else
            scsb.IntegratedSecurity = False
            scsb.UserID = clsSysParamUtil.GetDatabaseUser(dsn)
            scsb.Password = decodeString(clsSysParamUtil.GetDatabasePassword(dsn))
        End If

        Return scsb.ConnectionString
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text. An empty recordset or a null value raises
    ''' NullReferenceException, so callers must catch it.
    ''' </summary>
    Function GetSqlString4(conn As ADOConnection, sql As String) As String
        Try
            Dim rs = conn.ExecuteQuery(sql)

            If rs.EOF Then
                rs.Close()
                Throw New NullReferenceException("Empty recordset")
            End If

            If VB6VariantMethods.IsNull6(rs.Fields(0).Value) Then
                rs.Close()
                Throw New NullReferenceException("Null value returned")
            End If

            Dim ret = Convert.ToString(rs.Fields(0).Value)
            rs.Close()

            Return ret
        Catch ex As Exception
            Throw
        End Try
    End Function

    Function GetDbKeyValue4(conn As ADOConnection, key As String, Optional [default] As String = Nothing) As String
        Dim ret As String = [default]

        ' Single quotes are doubled so the key fits inside the literal; for example, a'b becomes
        ' 'a''b'.
        Dim sSqlString = String.Format("SELECT DbKeyValue FROM DbKeys WHERE DbKeyName='{0}'", Replace(key, "'", "''"))
        Try
            Using rs = conn.ExecuteQuery(sSqlString)
                If rs.EOF = False Then
                    ret = CStr(rs.Fields("DbKeyValue").Value)
                End If
            End Using
        Catch sqlEx As Exception
            ' Errors are logged and the default is returned, as it is when no row exists.
            LogThisIDE(sqlEx)
        End Try
        Return ret
    End Function

    Sub ReOrganizeSystemParams(ByRef conn As ADOConnection)

        Try
            Dim sGlobalAlert = GetSqlString4(conn, "SELECT LockIs FROM lsLocks WHERE RecordType = 93")
            SettingsHelper.DbSet("GlobalAlert", sGlobalAlert)
        Catch ex As Exception
            ' When record 93 is missing or null, the global alerts object from clsUpdate is stored
            ' as its dumpString text instead.
            Dim jColGlblAlert = New clsUpdate().GetGlobalAlertsObject()
            SettingsHelper.DbSet("GlobalAlert", jColGlblAlert.dumpString())
        End Try

        Try
            SettingsHelper.DbSet("MRUIpPort", GetSqlString4(conn, "SELECT LockIs FROM lsLocks WHERE RecordType = 95"))
        Catch ex As Exception

            ' When record 95 is missing or null, an empty string is stored.
            SettingsHelper.DbSet("MRUIpPort", "")
        End Try
    End Sub


End Module
