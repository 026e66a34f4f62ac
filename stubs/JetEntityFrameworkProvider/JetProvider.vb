' Plain stand-in for JetEntityFrameworkProvider (JetConnection, JetProviderServices), 022's Access
' branch. JetConnection hands on to the OLE DB Jet provider, which only a Windows machine with
' Access installed has; JetProviderServices has no Jet SQL generator and says so.

Namespace JetEntityFrameworkProvider

    Public Class JetConnection
        Inherits DbConnection
        Private ReadOnly _inner As New OleDbConnection()

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _inner.ConnectionString
            End Get
            Set(value As String)
                _inner.ConnectionString = value
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String
            Get
                Return _inner.Database
            End Get
        End Property
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return _inner.DataSource
            End Get
        End Property
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return _inner.ServerVersion
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return _inner.State
            End Get
        End Property
        Public Overrides Sub ChangeDatabase(databaseName As String)
            _inner.ChangeDatabase(databaseName)
        End Sub
        Public Overrides Sub Close()
            _inner.Close()
        End Sub
        Public Overrides Sub Open()
            _inner.Open()
        End Sub
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return _inner.BeginTransaction(isolationLevel)
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return _inner.CreateCommand()
        End Function
    End Class

    Public Class JetProviderServices
        Inherits DbProviderServices

        Protected Overrides Function GetDbProviderManifestToken(connection As DbConnection) As String
            Throw New NotSupportedException("No Jet (Access) engine on this machine.")
        End Function
        Protected Overrides Function GetDbProviderManifest(manifestToken As String) As DbProviderManifest
            Throw New NotSupportedException("No Jet (Access) engine on this machine.")
        End Function
        Protected Overrides Function CreateDbCommandDefinition(providerManifest As DbProviderManifest, commandTree As DbCommandTree) As DbCommandDefinition
            Throw New NotSupportedException("No Jet (Access) engine on this machine.")
        End Function
    End Class
End Namespace
