' Rolls back the initial database schema through Entity Framework's DbMigration API. Down removes
' the foreign keys linking the lock, latch, drug, incident and inventory tables, then the indexes
' on those key columns, then drops each table. The order matters because the database refuses to
' drop a table that a foreign key still references, so constraints must go before the tables they
' link.
Imports System.Data.Entity.Migrations

Namespace Migrations
    Partial Public NotInheritable Class InitialCreate
        Inherits DbMigration

        ''' <summary>
        ''' The migrator runs this when rolling back past this migration. Each call is queued as a
        ''' schema operation, so the sequence below is the sequence of statements issued.
        ''' </summary>
        Public Overrides Sub Down()
            ' Four tables reference Locks: AccessRightsGroup, Latch, Inventories and DrugLogs.
            ' Each of those constraints is removed here so that Locks can be dropped near the end.
            DropForeignKey("dbo.AccessRightsGroup", "LockSN", "dbo.Locks")
            DropForeignKey("dbo.AccessRightsGroup", "LatchID", "dbo.Latch")
            DropForeignKey("dbo.Latch", "LockSN", "dbo.Locks")
            DropForeignKey("dbo.Inventories", "LockSN", "dbo.Locks")
            DropForeignKey("dbo.DrugLogs", "LockSN", "dbo.Locks")
            DropForeignKey("dbo.Inventories", "TagNumber", "dbo.Drugs")
            DropForeignKey("dbo.Drugs", "IncidentNumber", "dbo.Incidents")
            DropForeignKey("dbo.DrugLogs", "IncidentNumber", "dbo.Incidents")
            DropForeignKey("dbo.Drugs", "DrugTypeID", "dbo.DrugTypes")
            DropForeignKey("dbo.DrugLogs", "TagNumber", "dbo.Drugs")
            DropForeignKey("dbo.Drugs", "ContainerID", "dbo.Containers")
            ' Each DropIndex identifies its index by the column array, so EF resolves {"LockSN"}
            ' on Inventories to the conventional name IX_LockSN. These indexes back the foreign
            ' key columns released above.
            DropIndex("dbo.Inventories", New String() { "LockSN" })
            DropIndex("dbo.Inventories", New String() { "TagNumber" })
            DropIndex("dbo.Drugs", New String() { "IncidentNumber" })
            DropIndex("dbo.Drugs", New String() { "ContainerID" })
            DropIndex("dbo.Drugs", New String() { "DrugTypeID" })
            DropIndex("dbo.DrugLogs", New String() { "LockSN" })
            DropIndex("dbo.DrugLogs", New String() { "IncidentNumber" })
            DropIndex("dbo.DrugLogs", New String() { "TagNumber" })
            DropIndex("dbo.Latch", New String() { "LockSN" })
            DropIndex("dbo.AccessRightsGroup", New String() { "LockSN" })
            DropIndex("dbo.AccessRightsGroup", New String() { "LatchID" })
            ' No foreign key dropped above touches the tables from here through
            ' DayTimeRestrictions, so their relative order carries no constraint.
            DropTable("dbo.zTmpAR")
            DropTable("dbo.UserHistory")
            DropTable("dbo.UserGroup")
            DropTable("dbo.UserDef")
            DropTable("dbo.TempLog")
            DropTable("dbo.sysdiagrams")
            DropTable("dbo.ServiceProviders")
            DropTable("dbo.ReportNarc")
            DropTable("dbo.ReportLock")
            DropTable("dbo.ReportDestination")
            DropTable("dbo.ReportDef")
            DropTable("dbo.Reminders")
            DropTable("dbo.Recipients")
            DropTable("dbo.RecipDevice")
            DropTable("dbo.NotifiedRecipDevice")
            DropTable("dbo.NotificationsArchive")
            DropTable("dbo.Notifications")
            DropTable("dbo.MfrAdminUsers")
            DropTable("dbo.lsPasscodes")
            DropTable("dbo.lsLog")
            DropTable("dbo.lsLocks")
            DropTable("dbo.lsLockLogInfo")
            DropTable("dbo.lsLockBin")
            DropTable("dbo.lsFirmware")
            DropTable("dbo.LockUserReminders")
            DropTable("dbo.LockStatusArchive")
            DropTable("dbo.LockStatus")
            DropTable("dbo.LockRecip")
            DropTable("dbo.LANMRU")
            DropTable("dbo.InterfaceUsers")
            DropTable("dbo.GroupDef")
            DropTable("dbo.Fates")
            DropTable("dbo.EntryLog")
            DropTable("dbo.EntryLogHistory")
            DropTable("dbo.EntryLogArchive")
            DropTable("dbo.DrugLogsArchive")
            DropTable("dbo.Destination")
            DropTable("dbo.DayTimeRestrictions")
            ' These last ten tables are the ones the earlier foreign keys linked. With those
            ' constraints gone, dropping Drugs before Containers, or Locks near the end, no longer
            ' fails.
            DropTable("dbo.Inventories")
            DropTable("dbo.Incidents")
            DropTable("dbo.DrugTypes")
            DropTable("dbo.Containers")
            DropTable("dbo.Drugs")
            DropTable("dbo.DrugLogs")
            DropTable("dbo.Locks")
            DropTable("dbo.Latch")
            DropTable("dbo.AccessRightsGroup")
            DropTable("dbo.AccessRights")
        End Sub
    End Class
End Namespace
