' Holds shared ORM state and an Entity Framework configuration that can register the SQL Server
' provider services for System.Data.SqlClient.
Imports System.Data.Entity

Public Class ORMGlobal
    Public Shared Context As Object
    Public Shared ConnectionString As String = ""
End Class
Public Class ORMConfiguration
    Inherits DbConfiguration
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The empty constructor does not call this method.
    ''' </summary>
    Sub DbContextConfiguration()
        MyBase.SetProviderServices("System.Data.SqlClient", System.Data.Entity.SqlServer.SqlProviderServices.Instance)
    End Sub
End Class
