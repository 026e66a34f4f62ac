Imports System.Data.Entity.Migrations

Namespace Migrations
    Partial Public NotInheritable Class InitialCreate
        Inherits DbMigration

    End Class

    Friend NotInheritable Class Configuration
        Inherits DbMigrationsConfiguration(Of ZenteBex.lvupdate.Models.ContextSQL.ContextSql)

        Public Sub New()
            ' Model changes must come through explicit migration classes; an update with
            ' unmigrated model changes fails.
            AutomaticMigrationsEnabled = False
        End Sub

        ''' <summary>
        ''' Runs after each update to the latest migration; it adds no rows.
        ''' </summary>
        Protected Overrides Sub Seed(context As ZenteBex.lvupdate.Models.ContextSQL.ContextSql)
            '  This method will be called after migrating to the latest version.

            '  You can use the DbSet(Of T).AddOrUpdate() helper extension method 
            '  to avoid creating duplicate seed data.
        End Sub
    End Class
End Namespace
