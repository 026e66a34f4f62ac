' Supplies Entity Framework with the metadata for the Initial migration. The Id orders it among
' migrations, and the Target model snapshot is read from this class's embedded resources under the
' name "Target".
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Resources

Partial Public Class Initial
    Inherits DbMigration

    Implements IMigrationMetadata

    ''' <summary>
    ''' Keyed by the Initial type, so lookups go to the resource file compiled alongside this class.
    ''' </summary>
    Private ReadOnly _resources As ResourceManager = New ResourceManager(GetType(Initial))

    Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
        Get
            Return "20120417161336_Initial"
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
        Get
            Return Nothing
        End Get
    End Property

    Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
        Get
            Return Me._resources.GetString("Target")
        End Get
    End Property
End Class
