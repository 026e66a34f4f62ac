' Configures Entity Framework for the BCP database and exposes its Locks table.
' ORMBcpConfiguration is attached through the DbConfigurationType attribute; it registers SQL
' Server provider services and creates the database on first use if it does not exist. ORMBcp
' connects with the connStrBcp setting.
Imports System.Data.Entity

Public Class ORMBcpConfiguration
    Inherits System.Data.Entity.DbConfiguration

    Public Sub New()
        DbContextConfiguration()
    End Sub

    Public Sub DbContextConfiguration()
        MyBase.SetDatabaseInitializer(Of ORMBcp)(New System.Data.Entity.CreateDatabaseIfNotExists(Of ORMBcp)())
        MyBase.SetProviderServices("System.Data.SqlClient", System.Data.Entity.SqlServer.SqlProviderServices.Instance)
    End Sub

End Class

<DbConfigurationTypeAttribute(GetType(ORMBcpConfiguration))>
Public Class ORMBcp
    Inherits DbContext

    Public Sub New()
        MyBase.New(My.Settings.connStrBcp)
    End Sub

    Public Overridable Property Locks As DbSet(Of LockBcp)

    Protected Overrides Sub OnModelCreating(modelBuilder As System.Data.Entity.DbModelBuilder)
        ' Marks ID as an identity column, matching identity:=True in the Initial migration, so the
        ' database assigns ID on insert.
        modelBuilder.Entity(Of LockBcp).Property(Function(e) e.ID).HasDatabaseGeneratedOption(System.ComponentModel.DataAnnotations.Schema.DatabaseGeneratedOption.Identity)
    End Sub

End Class
