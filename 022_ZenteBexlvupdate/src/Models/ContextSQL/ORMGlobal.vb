' Sets up Entity Framework 6 for ContextSql, choosing Jet provider services and connections when
' Db.IsAccessDb() returns True and SQL Server otherwise. OrmGlobal holds a shared connection
' string and a testing flag. The flag decides whether ConfigurationSql migrates the database
' automatically through TestConfiguration or leaves the schema alone. ConfigurationSql reads
' IsTesting only in its constructor, so the flag must be set before Entity Framework builds its
' configuration.
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.SqlServer
Imports DorteTia.VB.ODBCProvider
Imports DorteTia.VB.ODBCProvider.Data
Imports JetEntityFrameworkProvider
Imports lvSysParamUtil

Namespace Models.ContextSQL

Public NotInheritable Class TestConfiguration
    Inherits DbMigrationsConfiguration(Of ContextSql)

    Public Sub New()
        ' Automatic migrations let the schema follow the model without migration classes; this
        ' configuration is used only when OrmGlobal.IsTesting is True.
        AutomaticMigrationsEnabled = True
    End Sub

    Protected Overrides Sub Seed(context As ContextSql)
        ' This method will be called after migrating to the latest version.
    End Sub

End Class

''' <summary>
''' a global to set the ConnectionString
''' </summary>
Public Class OrmGlobal
    Shared _connectionString As String = ""
    Public Shared IsTesting As Boolean = False
    ''' <summary>
    ''' only set if you are testing, when regularly called it will
    ''' not reset the ConnectionString (Unless IsTesting)
    ''' </summary>
    ''' <returns></returns>
    Shared Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(pValue As String)
            ' The first non-empty value sticks outside testing, e.g. setting "A" then "B" leaves
            ' "A"; setting Nothing or "" while empty keeps the slot open.
            If IsTesting OrElse String.IsNullOrEmpty(_connectionString) Then
                _connectionString = pValue
            End If
        End Set
    End Property

End Class

Public Class ConfigurationSql
    Inherits DbConfiguration
    Public Sub New()
        If Db.IsAccessDb() Then
            SetProviderServices("JetEntityFrameworkProvider", New JetProviderServices())
        Else
            ' SQL operations that fail with transient errors are retried by this strategy.
            SetExecutionStrategy("System.Data.SqlClient", Function() New SqlAzureExecutionStrategy())
            SetProviderServices("System.Data.SqlClient", SqlProviderServices.Instance)
        End If
        ' Connections made by convention use MyDbConnectionFactory, which makes the same
        ' Access/SQL choice.
        SetDefaultConnectionFactory(New MyDbConnectionFactory())
        If OrmGlobal.IsTesting Then
            SetDatabaseInitializer(Of ContextSql)(New MigrateDatabaseToLatestVersion(Of ContextSql, TestConfiguration)())
        Else
            ' Outside testing, Entity Framework never creates or migrates the schema.
            SetDatabaseInitializer(Of ContextSql)(New NullDatabaseInitializer(Of ContextSql)())
        End If
    End Sub
End Class
Public Class MyDbConnectionFactory
    Implements IDbConnectionFactory
    Public Function CreateConnection(ByVal nameOrConnectionString As String) As DbConnection _
        Implements IDbConnectionFactory.CreateConnection
        If Db.IsAccessDb() Then
            ' The argument is used directly as the connection string.
            Return New JetConnection(nameOrConnectionString)
        Else
            Return New SqlClient.SqlConnection(nameOrConnectionString)
        End If
    End Function
End Class
End Namespace
