' Defines the schema change for the Initial migration. Up creates dbo.Locks with an identity
' integer key and one column for each LockBcp property. Down drops the same table so the migration
' can be reverted.
Imports System
Imports System.Data.Entity.Migrations

Partial Public Class Initial
    Inherits DbMigration

    Public Overrides Sub Up()
        ' String columns are left nullable. Only ID and MasterKey_Supervisor are declared
        ' non-nullable. Notes uses the SQL text store type, matching the Column attribute on
        ' LockBcp.Notes.
        CreateTable(
            "dbo.Locks",
            Function(c) New With {
                    .ID = c.Int(nullable:=False, identity:=True),
                    .SerialNumber = c.String(),
                    .PassCode = c.String(),
                    .REG_Reset = c.String(),
                    .ALL_Reset = c.String(),
                    .MasterKey = c.String(),
                    .MasterKey_Supervisor = c.Boolean(nullable:=False),
                    .ManufactureDate = c.String(),
                    .PasscodeDate = c.String(),
                    .FirmwareDate = c.String(),
                    .FirmwareState = c.String(),
                    .Company = c.String(),
                    .CompanyShipDate = c.String(),
                    .LabelID = c.String(),
                    .LockType = c.String(),
                    .Notes = c.String(storeType:="text")
                }) _
            .PrimaryKey(Function(t) t.ID)
    End Sub

    Public Overrides Sub Down()
        DropTable("dbo.Locks")
    End Sub

End Class
