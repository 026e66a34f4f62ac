' Defines the Up step of an Entity Framework code-first migration, which creates the
' dbo.JobAssignmentDetails table with seven required columns.
Imports System.Data.Entity.Migrations

Namespace Migrations
    
    Partial Public NotInheritable Class InitialCreate
        Inherits DbMigration
    
        ''' <summary>
        ''' Entity Framework runs Up when this migration is applied to the database.
        ''' </summary>
        Public Overrides Sub Up()
            ' Every column is non-nullable, so each insert must supply all seven values; LockSN is
            ' the only string column and holds at most 50 characters.
            CreateTable(
                "dbo.JobAssignmentDetails",
                Function(c) New With
                    {
                        .UserID = c.Int(nullable := False),
                        .LatchID = c.Int(nullable := False),
                        .LockSN = c.String(nullable := False, maxLength := 50),
                        .SlotNum = c.Int(nullable := False),
                        .Deleted = c.Boolean(nullable := False),
                        .Completed = c.Boolean(nullable := False),
                        .Changed = c.Boolean(nullable := False)
                    })
            
        End Sub
        
    End Class
    
End Namespace
