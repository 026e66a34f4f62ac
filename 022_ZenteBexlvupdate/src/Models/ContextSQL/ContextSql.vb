Imports System.ComponentModel.DataAnnotations ' required for DataType
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Common
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports System.Linq
Imports EntityFramework.Utilities
Imports System.Data.Entity.Infrastructure ' post-pim reqd for NavigationPropertyConfiguration

Namespace Models.ContextSQL

    <DbConfigurationType(GetType(ConfigurationSql))>
    Public Class ContextSql
        Inherits DbContext

        ''' <summary>
        ''' Each instance reads OrmGlobal.ConnectionString once, here. A context created before
        ''' login updates that value keeps the earlier string for its whole lifetime, so create
        ''' contexts after login rather than holding one across it.
        ''' </summary>
        Public Sub New()
            MyBase.New(OrmGlobal.ConnectionString) ' updated on the fly right after login, from database parameters (table SysParam) 

            If Debugger.IsAttached Then
                Database.Log = Sub(s As String) Return
            End If

            ' This applies to every command this context sends, both queries and SaveChanges. A
            ' statement still running after 60 seconds is cancelled and throws. The time to open
            ' the connection is governed by the connection string, not by this setting.
            Database.CommandTimeout = 60 ' 60 seconds
        End Sub

        ''' <summary>
        ''' Provides access to the AccessRight entities in the context.
        ''' </summary>
        Public Overridable Property AccessRights As DbSet(Of AccessRight)

        ''' <summary>
        ''' Provides access to the AccessRightsGroup entities in the context.
        ''' </summary>
        Public Overridable Property AccessRightsGroups As DbSet(Of AccessRightsGroup)

        ''' <summary>
        ''' Provides access to the Container entities in the context.
        ''' </summary>
        Public Overridable Property Containers As DbSet(Of Container)

        ''' <summary>
        ''' Provides access to the DayTimeRestriction entities in the context.
        ''' </summary>
        Public Overridable Property DayTimeRestrictions As DbSet(Of DayTimeRestriction)

        ''' <summary>
        ''' Provides access to the DbKeyTable entities in the context.
        ''' </summary>
        Public Overridable Property DbKeys As DbSet(Of DbKeyTable)

        ''' <summary>
        ''' Provides access to the Destination entities in the context.
        ''' </summary>
        Public Overridable Property Destinations As DbSet(Of Destination)

        ''' <summary>
        ''' Provides access to the DrugLog entities in the context.
        ''' </summary>
        Public Overridable Property DrugLogs As DbSet(Of DrugLog)

        ''' <summary>
        ''' Provides access to the Drug entities in the context.
        ''' </summary>
        Public Overridable Property Drugs As DbSet(Of Drug)

        ''' <summary>
        ''' Provides access to the DrugType entities in the context.
        ''' </summary>
        Public Overridable Property DrugTypes As DbSet(Of DrugType)

        ''' <summary>
        ''' Provides access to the DrugWaste entities in the context.
        ''' </summary>
        Public Overridable Property DrugWastes As DbSet(Of DrugWaste)

        ''' <summary>
        ''' Provides access to the EntryLog entities in the context.
        ''' </summary>
        Public Overridable Property EntryLogs As DbSet(Of EntryLog)

        ''' <summary>
        ''' Provides access to the EntryLogHistory entities in the context.
        ''' </summary>
        Public Overridable Property EntryLogHistories As DbSet(Of EntryLogHistory)

        ''' <summary>
        ''' Provides access to the Fate entities in the context.
        ''' </summary>
        Public Overridable Property Fates As DbSet(Of Fate)

        ''' <summary>
        ''' Provides access to the GroupDef entities in the context.
        ''' </summary>
        Public Overridable Property GroupDefs As DbSet(Of GroupDef)

        ''' <summary>
        ''' Provides access to the Incident entities in the context.
        ''' </summary>
        Public Overridable Property Incidents As DbSet(Of Incident)

        ''' <summary>
        ''' Provides access to the InterfaceUser entities in the context.
        ''' </summary>
        Public Overridable Property InterfaceUsers As DbSet(Of InterfaceUser)

        ''' <summary>
        ''' Provides access to the LANMRU entities in the context.
        ''' </summary>
        Public Overridable Property LANMRUs As DbSet(Of LANMRU)

        ''' <summary>
        ''' Provides access to the Latch entities in the context.
        ''' </summary>
        Public Overridable Property Latches As DbSet(Of Latch)

        ''' <summary>
        ''' Provides access to the LockRecips entities in the context.
        ''' </summary>
        Public Overridable Property LockRecips As DbSet(Of LockRecip)

        ''' <summary>
        ''' Provides access to the Locks entities in the context.
        ''' </summary>
        Public Overridable Property Locks As DbSet(Of Lock)

        ''' <summary>
        ''' Provides access to the LockStatus entities in the context.
        ''' </summary>
        Public Overridable Property LockStatus As DbSet(Of LockStatus)

        ''' <summary>
        ''' Provides access to the LockStatusArchive entities in the context.
        ''' </summary>
        Public Overridable Property LockStatusArchives As DbSet(Of LockStatusArchive)

        ''' <summary>
        ''' Provides access to the LockUserReminder entities in the context.
        ''' </summary>
        Public Overridable Property LockUserReminders As DbSet(Of LockUserReminder)

        ''' <summary>
        ''' Provides access to the lsFirmware entities in the context.
        ''' </summary>
        Public Overridable Property lsFirmwares As DbSet(Of lsFirmware)

        ''' <summary>
        ''' Provides access to the lsLock entities in the context.
        ''' </summary>
        Public Overridable Property lsLocks As DbSet(Of lsLock)

        ''' <summary>
        ''' Provides access to the MfrAdminUser entities in the context.
        ''' </summary>
        Public Overridable Property MfrAdminUsers As DbSet(Of MfrAdminUser)

        ''' <summary>
        ''' Provides access to the Notification entities in the context.
        ''' </summary>
        Public Overridable Property Notifications As DbSet(Of Notification)

        ''' <summary>
        ''' Provides access to the NotifiedRecipDevice entities in the context.
        ''' </summary>
        Public Overridable Property NotifiedRecipDevices As DbSet(Of NotifiedRecipDevice)

        ''' <summary>
        ''' Provides access to the RecipDevice entities in the context.
        ''' </summary>
        Public Overridable Property RecipDevices As DbSet(Of RecipDevice)

        ''' <summary>
        ''' Provides access to the Recipient entities in the context.
        ''' </summary>
        Public Overridable Property Recipients As DbSet(Of Recipient)

        ''' <summary>
        ''' Provides access to the Reminder entities in the context.
        ''' </summary>
        Public Overridable Property Reminders As DbSet(Of Reminder)

        ''' <summary>
        ''' Provides access to the ReportDef entities in the context.
        ''' </summary>
        Public Overridable Property ReportDefs As DbSet(Of ReportDef)

        ''' <summary>
        ''' Provides access to the ReportDestination entities in the context.
        ''' </summary>
        Public Overridable Property ReportDestinations As DbSet(Of ReportDestination)

        ''' <summary>
        ''' Provides access to the ReportLock entities in the context.
        ''' </summary>
        Public Overridable Property ReportLocks As DbSet(Of ReportLock)

        ''' <summary>
        ''' Provides access to the ReportNarc entities in the context.
        ''' </summary>
        Public Overridable Property ReportNarcs As DbSet(Of ReportNarc)

        ''' <summary>
        ''' Provides access to the ServiceProvider entities in the context.
        ''' </summary>
        Public Overridable Property ServiceProviders As DbSet(Of ServiceProvider)

        ''' <summary>
        ''' Provides access to the sysdiagrams entities in the context.
        ''' </summary>
        Public Overridable Property sysdiagrams As DbSet(Of sysdiagram)

        ''' <summary>
        ''' Provides access to the TempLog entities in the context.
        ''' </summary>
        Public Overridable Property TempLogs As DbSet(Of TempLog)

        ''' <summary>
        ''' Provides access to the UserDef entities in the context.
        ''' </summary>
        Public Overridable Property UserDefs As DbSet(Of UserDef)

        ''' <summary>
        ''' Provides access to the UserHistory entities in the context.
        ''' </summary>
        Public Overridable Property UserHistories As DbSet(Of UserHistory)

        ''' <summary>
        ''' Provides access to the zTmpAR entities in the context.
        ''' </summary>
        Public Overridable Property zTmpARs As DbSet(Of zTmpAR)


        ''' <summary>
        ''' Provides access to the DrugLogsArchive entities in the context.
        ''' </summary>
        Public Overridable Property DrugLogsArchives As DbSet(Of DrugLogsArchive)

        ''' <summary>
        ''' Provides access to the EntryLogArchive entities in the context.
        ''' </summary>
        Public Overridable Property EntryLogArchives As DbSet(Of EntryLogArchive)

        ''' <summary>
        ''' Provides access to the Inventory entities in the context.
        ''' </summary>
        Public Overridable Property Inventories As DbSet(Of Inventory)

        ''' <summary>
        ''' Provides access to the lsLockBin entities in the context.
        ''' </summary>
        Public Overridable Property lsLockBins As DbSet(Of lsLockBin)

        ''' <summary>
        ''' Provides access to the lsLockLogInfo entities in the context.
        ''' </summary>
        Public Overridable Property lsLockLogInfoes As DbSet(Of lsLockLogInfo)

        ''' <summary>
        ''' Provides access to the lsLog entities in the context.
        ''' </summary>
        Public Overridable Property lsLogs As DbSet(Of lsLog)

        ''' <summary>
        ''' Provides access to the lsPasscode entities in the context.
        ''' </summary>
        Public Overridable Property lsPasscodes As DbSet(Of lsPasscode)

        ''' <summary>
        ''' Provides access to the NotificationsArchive entities in the context.
        ''' </summary>
        Public Overridable Property NotificationsArchives As DbSet(Of NotificationsArchive)

        ''' <summary>
        ''' Provides access to the UserGroup entities in the context.
        ''' </summary>
        Public Overridable Property UserGroups As DbSet(Of UserGroup)

        ''' <summary>
        ''' EF runs this once per process for this context type and caches the model. Changes here
        ''' take effect only after a restart. Fluent settings here take precedence over data
        ''' annotations on the entity classes. UserGroup, configured at the end, is keyed on the
        ''' pair (UserID, GroupID): a user can be in many groups, but adding the same user and group
        ''' pair twice fails on insert.
        ''' </summary>
        Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
            modelBuilder.Conventions.Add(New DataTypePropertyAttributeConvention())
            ' FK Relationships 
            modelBuilder.Entity(Of AccessRight)() _
                  .HasRequired(Function(e) e.Latch) _
                  .WithMany(Function(e) e.AccessRights) _
                  .HasForeignKey(Function(e) e.LatchID) _
                  .WillCascadeOnDelete(False)
            ' Together with the Latch relationship above, every AccessRight needs both a Latch and
            ' a Lock. LockSN must match an existing Lock key. Cascade is off on both, so a Lock or
            ' Latch that still has AccessRights cannot be deleted until those rows are removed
            ' first.
            modelBuilder.Entity(Of AccessRight)() _
                   .HasRequired(Function(e) e.Lock) _
                   .WithMany(Function(e) e.AccessRights) _
                   .HasForeignKey(Function(e) e.LockSN) _
                   .WillCascadeOnDelete(False)
            ' The Lock link is optional, so LockSN may be Nothing and the group is then not tied
            ' to any lock. The Latch link is still required.
            modelBuilder.Entity(Of AccessRightsGroup)() _
                  .HasOptional(Function(e) e.Lock) _
                  .WithMany(Function(e) e.AccessRightsGroups) _
                  .HasForeignKey(Function(e) e.LockSN) _
                  .WillCascadeOnDelete(False)
            modelBuilder.Entity(Of AccessRightsGroup)() _
                  .HasRequired(Function(e) e.Latch) _
                  .WithMany(Function(e) e.AccessRightsGroups) _
                  .HasForeignKey(Function(e) e.LatchID) _
                  .WillCascadeOnDelete(False)
            ' IsUnicode(False) maps a string to varchar instead of nvarchar, at one byte per
            ' character. Characters outside the column's code page are replaced when saved, so a
            ' value read back can differ from the one written. Parameters are sent as varchar too,
            ' which keeps comparisons on these columns free of type conversion.
            modelBuilder.Entity(Of Destination)() _
                   .Property(Function(e) e.DestName) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Destination)() _
                   .Property(Function(e) e.DestType) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Destination)() _
                   .Property(Function(e) e.DestAddress) _
                   .IsUnicode(False)
            ' No foreign key property is named, so EF picks the column by its naming convention.
            ' Every Inventory must have a Drug. With cascade off, deleting a Drug that still has
            ' Inventory rows fails.
            modelBuilder.Entity(Of Drug)() _
               .HasMany(Function(e) e.Inventories) _
               .WithRequired(Function(e) e.Drug) _
               .WillCascadeOnDelete(False)
            modelBuilder.Entity(Of Drug)() _
                   .HasOptional(Function(e) e.Container)
            modelBuilder.Entity(Of Drug)() _
                   .HasRequired(Function(e) e.DrugType)
            ' TagNumber is the foreign key to Drug and may be Nothing, so a log row can exist
            ' without a drug. When a Drug is deleted, EF sets TagNumber to Nothing only on logs
            ' already loaded in this context. Log rows not loaded still reference the Drug, and
            ' the database refuses the delete.
            modelBuilder.Entity(Of Drug)() _
                   .HasMany(Function(e) e.DrugLogs) _
                   .WithOptional(Function(e) e.Drug) _
                   .HasForeignKey(Function(e) e.TagNumber) _
                   .WillCascadeOnDelete(False)
            ' Archived logs reference Drug through the same TagNumber key. A Drug therefore stays
            ' referenced after its logs move to the archive, and deleting it is subject to the
            ' same rule as live logs.
            modelBuilder.Entity(Of Drug)() _
                   .HasMany(Function(e) e.DrugLogsArchive) _
                   .WithOptional(Function(e) e.Drug) _
                   .HasForeignKey(Function(e) e.TagNumber) _
                   .WillCascadeOnDelete(False)
            ' This is the same relationship as the Drug-side HasRequired(DrugType) above, seen
            ' from the DrugType end. It names the Drugs collection and turns off cascade, so a
            ' DrugType still used by any Drug cannot be deleted. Both ends must describe the same
            ' pair of navigations.
            modelBuilder.Entity(Of DrugType)() _
               .HasMany(Function(e) e.Drugs) _
               .WithRequired(Function(e) e.DrugType) _
               .WillCascadeOnDelete(False)
            modelBuilder.Entity(Of EntryLog)() _
                  .Property(Function(e) e.Status) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of EntryLogHistory)() _
                  .Property(Function(e) e.LockName) _
                  .IsUnicode(False)
            ' FateCode may be Nothing for inventory with no fate yet. A Fate still referenced by
            ' Inventory rows cannot be deleted.
            modelBuilder.Entity(Of Inventory)() _
                  .HasOptional(Function(e) e.Fate) _
                  .WithMany(Function(e) e.Inventories) _
                  .HasForeignKey(Function(e) e.FateCode) _
                  .WillCascadeOnDelete(False)
            ' All LANMRU text columns below, including keys, credentials and certificate file
            ' names, are single-byte varchar under the same code page rule.
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.RecordType) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                  .Property(Function(e) e.PSK) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.WEPkey) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.WPAtype) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.SSID) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.ServerIP) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.LockIP) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.GatewayIP) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.WEPtype) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.SubnetMask) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.RadiusCA) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.RadiusUname) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.RadiusUPW) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.RadiusDomain) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.ClientCA) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.ClientCA2) _
                   .IsUnicode(False)
            ' This and SharedSecretENC are varchar, so whatever string is stored must survive the
            ' column's code page. Binary data kept here as text must be in an ASCII-only form such
            ' as Base64, or the round trip alters it.
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.ClientPrivKeyENC) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.SharedSecretENC) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.RCAfilename) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.CCAfilename) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.CCA2filename) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LANMRU)() _
                   .Property(Function(e) e.CPKfilename) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Lock)() _
                   .Property(Function(e) e.JCObject) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Lock)() _
                   .Property(Function(e) e.LatchConfig)
            ' Every Inventory needs a Lock as well as a Drug. With cascade off, a Lock that still
            ' holds Inventory rows cannot be deleted.
            modelBuilder.Entity(Of Lock)() _
               .HasMany(Function(e) e.Inventories) _
               .WithRequired(Function(e) e.Lock) _
               .WillCascadeOnDelete(False)
            ' A Latch may have no Lock, and LockSN is then Nothing. Deleting a Lock with latches
            ' in the database fails. For latches already loaded in this context, EF clears their
            ' LockSN instead.
            modelBuilder.Entity(Of Lock)() _
                   .HasMany(Function(e) e.Latches) _
                   .WithOptional(Function(e) e.Lock) _
                   .HasForeignKey(Function(e) e.LockSN) _
                   .WillCascadeOnDelete(False)
            ' Every Lock must reference an lsLock before it can be saved.
            modelBuilder.Entity(Of Lock)() _
                  .HasRequired(Function(e) e.LsLock)
            modelBuilder.Entity(Of LockStatus)() _
                  .Property(Function(e) e.LockSN) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of LockStatus)() _
                   .Property(Function(e) e.MoreData) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LockStatus)() _
                  .Property(Function(e) e.Status) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of LockStatus)() _
                   .Property(Function(e) e.Flags) _
                   .IsUnicode(False)
            ' These mirror the LockStatus mappings above, so text copied from LockStatus into the
            ' archive keeps the same column types.
            modelBuilder.Entity(Of LockStatusArchive)() _
                   .Property(Function(e) e.MoreData) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LockStatusArchive)() _
                   .Property(Function(e) e.Status) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of LockStatusArchive)() _
                   .Property(Function(e) e.Flags) _
                   .IsUnicode(False)
            ' IsFixedLength makes codeID a char(n) column, padded with trailing spaces. For
            ' example, "AB" stored in char(4) reads back as "AB  ". SQL Server comparisons ignore
            ' the padding, but .NET string equality does not, so trim before comparing in code.
            modelBuilder.Entity(Of lsFirmware)() _
                  .Property(Function(e) e.codeID) _
                  .IsFixedLength() _
                  .IsUnicode(False)
            modelBuilder.Entity(Of lsFirmware)() _
                  .Property(Function(e) e.Hardware) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of lsFirmware)() _
                  .Property(Function(e) e.RevString) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of lsFirmware)() _
                  .Property(Function(e) e.Code) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of lsFirmware)() _
                  .Property(Function(e) e.ApplyTo) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of lsLock)() _
                  .Property(Function(e) e.LockIs) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of lsLock)() _
                  .Property(Function(e) e.LockWas) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of Notification)() _
                   .Property(Function(e) e.Subject) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Notification)() _
                   .Property(Function(e) e.Body) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Notification)() _
                   .Property(Function(e) e.Status) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Notification)() _
                   .Property(Function(e) e.AlertMore) _
                   .IsUnicode(False)
            ' DeviceType and DeviceNumber match the RecipDevice mappings below, so values copied
            ' between the two tables compare without type conversion.
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.DeviceType) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.DeviceNumber) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.MessageId) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.MessageKey) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.MsgResponseStatus) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.MsgResponseDesc) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.QueryResponseStatus) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                    .Property(Function(e) e.QueryResponseDesc) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of NotifiedRecipDevice)() _
                   .Property(Function(e) e.RecipResponse) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of RecipDevice)() _
                    .Property(Function(e) e.DeviceType) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of RecipDevice)() _
                    .Property(Function(e) e.DeviceNumber) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of Recipient)() _
                   .Property(Function(e) e.RecipName) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Recipient)() _
                   .Property(Function(e) e.Availability) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Recipient)() _
                   .Property(Function(e) e.Notes) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Recipient)() _
                   .Property(Function(e) e.NotifyOf) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Reminder)() _
                   .Property(Function(e) e.RemText) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Reminder)() _
                   .Property(Function(e) e.RemSegs) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Reminder)() _
                   .Property(Function(e) e.EncodedTime) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Reminder)() _
                   .Property(Function(e) e.CreatedBy) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of Reminder)() _
                   .Property(Function(e) e.ModifiedBy) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of ReportDef)() _
                  .Property(Function(e) e.RepTitle) _
                  .IsUnicode(False)
            modelBuilder.Entity(Of ReportDef)() _
                   .Property(Function(e) e.RepTypesFormats) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of ReportDef)() _
                   .Property(Function(e) e.Notes) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of ServiceProvider)() _
                    .Property(Function(e) e.ProviderName) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of ServiceProvider)() _
                    .Property(Function(e) e.ProviderType) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of ServiceProvider)() _
                    .Property(Function(e) e.LoginName) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of ServiceProvider)() _
                    .Property(Function(e) e.LoginPW) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of ServiceProvider)() _
                    .Property(Function(e) e.MiscObj) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of ServiceProvider)() _
                    .Property(Function(e) e.URL) _
                    .IsUnicode(False)
            modelBuilder.Entity(Of TempLog)() _
                   .Property(Function(e) e.Readings) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of UserDef)() _
                   .Property(Function(e) e.MiscObj) _
                   .IsUnicode(False)
            modelBuilder.Entity(Of EntryLogArchive)() _
                .Property(Function(e) e.Status) _
                .IsUnicode(False)
            modelBuilder.Entity(Of lsLockBin)() _
                .Property(Function(e) e.Data) _
                .IsUnicode(False)
            modelBuilder.Entity(Of lsLog)() _
                .Property(Function(e) e.eventWhat) _
                .IsUnicode(False)
            modelBuilder.Entity(Of lsLog)() _
                .Property(Function(e) e.eventActor) _
                .IsUnicode(False)
            modelBuilder.Entity(Of lsLog)() _
                .Property(Function(e) e.eventTarget) _
                .IsUnicode(False)
            modelBuilder.Entity(Of lsLog)() _
                .Property(Function(e) e.eventMore) _
                .IsUnicode(False)
            modelBuilder.Entity(Of lsPasscode)() _
                .Property(Function(e) e.Passcode) _
                .IsUnicode(False)
            ' These mirror the Notification mappings, so Subject, Body, Status and AlertMore keep
            ' the same column types when rows are archived.
            modelBuilder.Entity(Of NotificationsArchive)() _
                .Property(Function(e) e.Subject) _
                .IsUnicode(False)
            modelBuilder.Entity(Of NotificationsArchive)() _
                .Property(Function(e) e.Body) _
                .IsUnicode(False)
            modelBuilder.Entity(Of NotificationsArchive)() _
                .Property(Function(e) e.Status) _
                .IsUnicode(False)
            modelBuilder.Entity(Of NotificationsArchive)() _
                .Property(Function(e) e.AlertMore) _
                .IsUnicode(False)
            ' composite key (UserGroup is so small an entity it is only loaded in its entirety)
            modelBuilder.Entity(Of UserGroup)().HasKey(Function(e) New With {e.UserID, e.GroupID})
        End Sub


        ''' <summary>
        ''' This convention is driven by DataTypeAttribute. Only a custom type name of "AccessShort"
        ''' changes the column type. For any other name, and for attributes built from a DataType
        ''' enum value, the column type is left to the other conventions.
        ''' </summary>
        Public Class DataTypePropertyAttributeConvention
            Inherits System.Data.Entity.ModelConfiguration.Conventions.PrimitivePropertyAttributeConfigurationConvention(Of DataTypeAttribute)

            ''' <summary>
            ''' EF calls this for each primitive property that carries a DataTypeAttribute, passing
            ''' that attribute.
            ''' </summary>
            Public Overrides Sub Apply(configuration As ModelConfiguration.Configuration.ConventionPrimitivePropertyConfiguration, attribute As DataTypeAttribute)
                ' smallint holds -32,768 to 32,767, so a property mapped this way must never need
                ' a value outside that range.
                If attribute.CustomDataType = "AccessShort" Then configuration.HasColumnType("smallint")
            End Sub
        End Class

    End Class

End Namespace
