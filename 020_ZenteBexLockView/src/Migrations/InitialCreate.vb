' Supplies Entity Framework with this migration's identity and its model snapshots by implementing
' IMigrationMetadata, reading the target model from this class's embedded resources.
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure

Namespace Migrations
    <System.CodeDom.Compiler.GeneratedCode("EntityFramework.Migrations", "6.4.0")>
    Partial Public NotInheritable Class InitialCreate
        Inherits DbMigration
        Implements IMigrationMetadata
        ''' <summary>
        ''' The lookup is keyed by this class's type, so Target resolves only when the matching
        ''' resource file is embedded.
        ''' </summary>
        Private ReadOnly Resources As New System.Resources.ResourceManager(GetType(InitialCreate))

        Private ReadOnly Property IMigrationMetadata_Id As String Implements IMigrationMetadata.Id
            Get
                ' Entity Framework records this Id for applied migrations, so changing it makes
                ' the migration appear unapplied.
                Return "202003242112213_InitialCreate"
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Source As String Implements IMigrationMetadata.Source
            Get
                ' No source model is given.
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property IMigrationMetadata_Target As String Implements IMigrationMetadata.Target
            Get
                Return Resources.GetString("Target")
            End Get
        End Property
    End Class
End Namespace
