-- LockView database: the tables that the program reads and writes but that no code of the
-- program creates (SQL Server, T-SQL; batches end with GO). Run once on an empty database.
-- Columns and types follow the entity classes (022 Models/ContextSQL, 020 AccessRight, AR.vb,
-- LockUserReminder, ReportDestination, lsPasscode) and the program's SQL in 019, 020, 022, 023.
-- The tables are at the level the program checks for (ScriptLevel 553, DbLevel 566: the rows at
-- the end), so 020 PatchDB.ApplyDbUpdates has nothing left to patch. Not here: what 020's EF migrations
-- create (JobAssignmentDetails, udf*, v*, versionInfo, __MigrationHistory), the work tables that
-- modAccessRights creates itself (SelectedLatch*, UserCompat*, GroupCompat*), and the separate
-- manufacturing, preset and BCP databases.

CREATE TABLE AccessRights (
    UserID int NOT NULL,
    LatchID int NOT NULL,
    LockSN nvarchar(50) NOT NULL,
    SlotNum int NOT NULL,
    Deleted bit NOT NULL,
    Completed bit NOT NULL,
    Changed bit NOT NULL,
    CONSTRAINT PK_AccessRights PRIMARY KEY (UserID, LatchID))
GO
CREATE TABLE AccessRightsGroup (
    GroupID int NOT NULL,
    LatchID int NOT NULL,
    LockSN nvarchar(50) NULL,
    Deleted bit NOT NULL,
    Completed bit NOT NULL,
    Changed bit NOT NULL,
    CONSTRAINT PK_AccessRightsGroup PRIMARY KEY (GroupID, LatchID))
GO
CREATE TABLE Containers (
    ID int IDENTITY(1,1) NOT NULL,
    ContainerName nvarchar(50) NOT NULL,
    Deleted bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_Containers PRIMARY KEY (ID))
GO
CREATE TABLE DayTimeRestrictions (
    DTRID int IDENTITY(1,1) NOT NULL,
    SunF nvarchar(50) NULL, SunT nvarchar(50) NULL,
    MonF nvarchar(50) NULL, MonT nvarchar(50) NULL,
    TueF nvarchar(50) NULL, TueT nvarchar(50) NULL,
    WedF nvarchar(50) NULL, WedT nvarchar(50) NULL,
    ThuF nvarchar(50) NULL, ThuT nvarchar(50) NULL,
    FriF nvarchar(50) NULL, FriT nvarchar(50) NULL,
    SatF nvarchar(50) NULL, SatT nvarchar(50) NULL,
    CONSTRAINT PK_DayTimeRestrictions PRIMARY KEY (DTRID))
GO
-- No key: message boxes (DbMsgBox, DbAlertMsgBox) add one row per message under the same name.
CREATE TABLE DbKeys (
    DbKeyName nvarchar(255) NOT NULL,
    DbKeyValue nvarchar(max) NOT NULL,
    DbKeyDate datetime NULL DEFAULT (getdate()))
GO
CREATE TABLE Destination (
    DestID int IDENTITY(1,1) NOT NULL,
    DestName varchar(30) NOT NULL,
    DestType varchar(1) NOT NULL,
    DestAddress varchar(200) NOT NULL,
    CONSTRAINT PK_Destination PRIMARY KEY (DestID))
GO
CREATE TABLE DrugLogs (
    ID int IDENTITY(1,1) NOT NULL,
    TagNumber nvarchar(50) NULL,
    IncidentNumber nvarchar(50) NULL,
    LockSN nvarchar(50) NULL,
    Username nvarchar(50) NULL,
    TypeOfAccess nvarchar(50) NULL,
    AccessCodeUsed nvarchar(50) NULL,
    Status nvarchar(200) NULL,
    EventDate datetime NOT NULL,
    InsertDate datetime NOT NULL DEFAULT (getdate()),
    LockName nvarchar(50) NULL,
    CONSTRAINT PK_DrugLogs PRIMARY KEY (ID))
GO
-- Same columns in the same order as DrugLogs ("INSERT INTO DrugLogsArchive SELECT * FROM DrugLogs").
CREATE TABLE DrugLogsArchive (
    ID int NOT NULL,
    TagNumber nvarchar(50) NULL,
    IncidentNumber nvarchar(50) NULL,
    LockSN nvarchar(50) NULL,
    Username nvarchar(50) NULL,
    TypeOfAccess nvarchar(50) NULL,
    AccessCodeUsed nvarchar(50) NULL,
    Status nvarchar(200) NULL,
    EventDate datetime NOT NULL,
    InsertDate datetime NOT NULL,
    LockName nvarchar(50) NULL,
    CONSTRAINT PK_DrugLogsArchive PRIMARY KEY (ID))
GO
CREATE TABLE Drugs (
    TagNumber nvarchar(50) NOT NULL,
    DrugTypeID int NOT NULL,
    ContainerID int NULL,
    Manufacturer nvarchar(50) NULL,
    Lot nvarchar(50) NULL,
    ExpirationDate datetime NULL,
    AddDate datetime NULL,
    AddBy nvarchar(50) NULL,
    ModifyDate datetime NULL,
    ModifyBy nvarchar(50) NULL,
    IncidentNumber nvarchar(50) NULL,
    EPC nvarchar(50) NULL,
    Deleted bit NOT NULL DEFAULT 0,
    CurrentState nvarchar(200) NULL,
    ReasonInactive nvarchar(200) NULL,
    Active bit NOT NULL DEFAULT 1,
    CONSTRAINT PK_Drugs PRIMARY KEY (TagNumber))
GO
CREATE TABLE DrugTypes (
    ID int IDENTITY(1,1) NOT NULL,
    NarcName nvarchar(max) NOT NULL,
    NarcName6 nvarchar(max) NOT NULL,
    Deleted bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_DrugTypes PRIMARY KEY (ID))
GO
-- As PatchDB's update 566 creates it on an older database (ModifyDate nullable, as the entity has it).
CREATE TABLE DrugWastes (
    ID int IDENTITY(1,1) NOT NULL,
    TagNumber nvarchar(50) NULL,
    Details nvarchar(max) NULL,
    ModifyBy nvarchar(50) NULL,
    ModifyDate datetime NULL,
    AddBy nvarchar(50) NULL,
    AddDate datetime NOT NULL DEFAULT (getdate()),
    Deleted bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_DrugWaste PRIMARY KEY (ID))
GO
CREATE TABLE EntryLog (
    RecordID int IDENTITY(1,1) NOT NULL,
    SessionID nvarchar(50) NULL,
    Username nvarchar(50) NULL,
    TypeofAccess nvarchar(50) NULL,
    AccessCodeUsed nvarchar(50) NULL,
    Status varchar(200) NULL,
    StatusCode nvarchar(50) NULL,
    ExtraData nvarchar(50) NULL,
    DateOfEntry datetime NULL,
    TimeOfEntry datetime NULL,
    LockSN nvarchar(50) NOT NULL,
    CONSTRAINT PK_EntryLog PRIMARY KEY (RecordID))
GO
-- Same columns in the same order as EntryLog; no key (PatchDB's update 502 drops it).
CREATE TABLE EntryLogArchive (
    RecordID int NOT NULL,
    SessionID nvarchar(50) NULL,
    Username nvarchar(50) NULL,
    TypeofAccess nvarchar(50) NULL,
    AccessCodeUsed nvarchar(50) NULL,
    Status varchar(200) NULL,
    StatusCode nvarchar(50) NULL,
    ExtraData nvarchar(50) NULL,
    DateOfEntry datetime NULL,
    TimeOfEntry datetime NULL,
    LockSN nvarchar(50) NOT NULL)
GO
CREATE TABLE EntryLogHistory (
    RecordID int IDENTITY(1,1) NOT NULL,
    SessionID nvarchar(50) NULL,
    LastNumber int NOT NULL DEFAULT 0,
    DateTimeRead datetime NULL,
    Archived bit NOT NULL DEFAULT 0,
    LockSN nvarchar(50) NOT NULL,
    LockName varchar(50) NULL,
    CONSTRAINT PK_EntryLogHistory PRIMARY KEY (RecordID))
GO
CREATE TABLE Fates (
    Code nvarchar(4) NOT NULL,
    Description nvarchar(50) NOT NULL,
    Active bit NOT NULL,
    Deleted bit NOT NULL,
    CONSTRAINT PK_Fates PRIMARY KEY (Code))
GO
CREATE TABLE GroupDef (
    GroupID int IDENTITY(1,1) NOT NULL,
    GroupName nvarchar(50) NOT NULL,
    DTRID int NOT NULL,
    CONSTRAINT PK_GroupDef PRIMARY KEY (GroupID))
GO
CREATE TABLE Incidents (
    IncidentNumber nvarchar(50) NOT NULL,
    IncidentDate datetime NOT NULL,
    Details nvarchar(max) NULL,
    AddBy nvarchar(50) NOT NULL,
    AddDate datetime NOT NULL DEFAULT (getdate()),
    ModifyBy nvarchar(50) NULL,
    ModifyDate datetime NULL,
    Deleted bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_Incidents PRIMARY KEY (IncidentNumber))
GO
-- Acl in place of the older Supervisor column (PatchDB's update 562).
CREATE TABLE InterfaceUsers (
    UID int IDENTITY(1,1) NOT NULL,
    Username nvarchar(50) NULL,
    Password nvarchar(50) NULL,
    Acl int NOT NULL DEFAULT 0,
    CreateDateTime datetime NULL,
    ModifyDateTime datetime NULL,
    ModifyUser nvarchar(50) NULL,
    CONSTRAINT PK_InterfaceUsers PRIMARY KEY (UID))
GO
CREATE TABLE Inventories (
    TagNumber nvarchar(50) NOT NULL,
    LockSN nvarchar(50) NOT NULL,
    LocalID nvarchar(4) NOT NULL,
    Tamper bit NOT NULL DEFAULT 0,
    Limbo bit NOT NULL DEFAULT 0,
    FateCode nvarchar(4) NULL,
    NotifyIfAbsent bit NOT NULL DEFAULT 0,
    LastSeenDate datetime NOT NULL DEFAULT (getdate()),
    CONSTRAINT PK_Inventories PRIMARY KEY (TagNumber, LockSN, LocalID))
GO
-- frmNetwModuleConfig adds a row with RecordType alone, then fills it in.
CREATE TABLE LANMRU (
    ID int IDENTITY(1,1) NOT NULL,
    RecordType varchar(10) NULL,
    PSK varchar(160) NOT NULL DEFAULT '',
    WEPkey varchar(66) NOT NULL DEFAULT '',
    WPAtype varchar(3) NULL,
    SSID varchar(32) NOT NULL DEFAULT '',
    ServerIP varchar(21) NOT NULL DEFAULT '',
    LockIP varchar(15) NOT NULL DEFAULT '',
    GatewayIP varchar(15) NOT NULL DEFAULT '',
    WEPtype varchar(1) NOT NULL DEFAULT '',
    SubnetMask varchar(15) NOT NULL DEFAULT '',
    RadiusCA varchar(max) NOT NULL DEFAULT '',
    RadiusUname varchar(128) NOT NULL DEFAULT '',
    RadiusUPW varchar(128) NOT NULL DEFAULT '',
    RadiusDomain varchar(128) NOT NULL DEFAULT '',
    ClientCA varchar(max) NOT NULL DEFAULT '',
    ClientCA2 varchar(max) NOT NULL DEFAULT '',
    ClientPrivKeyENC varchar(max) NOT NULL DEFAULT '',
    SharedSecretENC varchar(256) NOT NULL DEFAULT '',
    RCAfilename varchar(256) NOT NULL DEFAULT '',
    CCAfilename varchar(256) NOT NULL DEFAULT '',
    CCA2filename varchar(256) NOT NULL DEFAULT '',
    CPKfilename varchar(256) NOT NULL DEFAULT '',
    CONSTRAINT PK_LANMRU PRIMARY KEY (ID))
GO
-- modAccessRights adds bare latches 3 to 32 with LockSN and LatchNum alone.
CREATE TABLE Latch (
    LatchID int IDENTITY(1,1) NOT NULL,
    LockSN nvarchar(50) NULL,
    LatchNum int NOT NULL,
    LType int NOT NULL DEFAULT 0,
    LName nvarchar(50) NOT NULL DEFAULT '',
    Active bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_Latch PRIMARY KEY (LatchID))
GO
CREATE TABLE LockRecip (
    LockSN nvarchar(50) NOT NULL,
    RecipID int NOT NULL,
    CONSTRAINT PK_LockRecip PRIMARY KEY (LockSN, RecipID))
GO
-- Locks are added with the columns at hand (022 modLockServ, 020 lock editor and wizard).
CREATE TABLE Locks (
    LockSN nvarchar(50) NOT NULL,
    SV07_State nvarchar(50) NULL,
    DrawerAlarm bit NOT NULL DEFAULT 0,
    JCObject varchar(max) NULL,
    LockName nvarchar(50) NULL,
    LockLocation nvarchar(50) NULL,
    LockType nvarchar(1) NULL,
    LatchConfig smallint NULL DEFAULT 0,
    AudioVolume nvarchar(50) NULL,
    TiltSensitivity nvarchar(50) NULL,
    Voltage nvarchar(2) NULL,
    Reader_KBD bit NOT NULL DEFAULT 0,
    Reader_PRX bit NOT NULL DEFAULT 0,
    Reader_MAG bit NOT NULL DEFAULT 0,
    Reader_BAR bit NOT NULL DEFAULT 0,
    Reader_XBA bit NOT NULL DEFAULT 0,
    CONSTRAINT PK_Locks PRIMARY KEY (LockSN))
GO
-- The lock server adds status rows without InsertDate, OverdueTime and Status.
CREATE TABLE LockStatus (
    StatusID int IDENTITY(1,1) NOT NULL,
    LockSN varchar(16) NOT NULL,
    InsertDate datetime NOT NULL DEFAULT (getdate()),
    OverdueTime datetime NOT NULL DEFAULT (getdate()),
    AjarPeriod int NOT NULL DEFAULT 0,
    Breakin bit NOT NULL DEFAULT 0,
    CurrTemp int NOT NULL DEFAULT 0,
    MinTemp int NOT NULL DEFAULT 0,
    MaxTemp int NOT NULL DEFAULT 0,
    BatteryState smallint NOT NULL DEFAULT 0,
    MoreData varchar(max) NOT NULL DEFAULT '',
    Status varchar(100) NOT NULL DEFAULT '',
    Flags varchar(50) NOT NULL DEFAULT '',
    CONSTRAINT PK_LockStatus PRIMARY KEY (StatusID))
GO
-- Same columns in the same order as LockStatus ("INSERT INTO LockStatusArchive SELECT * FROM LockStatus").
CREATE TABLE LockStatusArchive (
    StatusID int NOT NULL,
    LockSN nvarchar(50) NOT NULL,
    InsertDate datetime NOT NULL,
    OverdueTime datetime NOT NULL,
    AjarPeriod int NOT NULL,
    Breakin bit NOT NULL,
    CurrTemp int NULL,
    MinTemp int NULL,
    MaxTemp int NULL,
    BatteryState smallint NOT NULL,
    MoreData varchar(max) NOT NULL,
    Status varchar(100) NOT NULL,
    Flags varchar(50) NOT NULL,
    CONSTRAINT PK_LockStatusArchive PRIMARY KEY (StatusID))
GO
CREATE TABLE LockUserReminders (
    LockSN nvarchar(50) NOT NULL,
    ReminderID int NOT NULL,
    UserID int NOT NULL,
    CONSTRAINT PK_LockUserReminders PRIMARY KEY (LockSN, ReminderID, UserID))
GO
CREATE TABLE lsFirmware (
    codeID char(36) NOT NULL,
    Hardware varchar(15) NOT NULL,
    RevString varchar(63) NOT NULL,
    RevDate datetime NOT NULL,
    OK bit NOT NULL,
    Code varchar(max) NOT NULL,
    ApplyTo varchar(16) NULL,
    CONSTRAINT PK_lsFirmware PRIMARY KEY (codeID, Hardware))
GO
CREATE TABLE lsLockBin (
    LockSN nvarchar(50) NOT NULL,
    subID smallint NOT NULL,
    Page int NOT NULL,
    ChangeCount float NOT NULL DEFAULT 0,
    Data varchar(6000) NULL)
GO
CREATE TABLE lsLockLogInfo (
    lockSN nvarchar(50) NOT NULL,
    changeSeed int NOT NULL,
    changeSeedCount int NOT NULL,
    baseLogId float NOT NULL,
    lastLogId float NOT NULL)
GO
-- One row per lock (RecordType 1) and one per database lock that a program holds (RecordType 75,
-- 77, 79 from DbLock, LockSN the target), as PatchDB's update 567 keys it.
CREATE TABLE lsLocks (
    RecordType smallint NOT NULL DEFAULT 1,
    LockSN nvarchar(50) NOT NULL,
    PollTime datetime NULL,
    LockIs varchar(max) NULL,
    IsTime datetime NULL,
    LockWas varchar(max) NULL,
    WasTime datetime NOT NULL DEFAULT (getdate()),
    UpdateTime datetime NOT NULL DEFAULT (getdate()),
    CONSTRAINT PK_lsLocks PRIMARY KEY (LockSN, RecordType))
GO
-- 019 jcLock.copyLockRecToLogDatabase keeps copies of lock records here.
CREATE TABLE lsLocksDebug (
    DebugRecordType nchar(1) NULL,
    DebugRecordTime datetime NULL,
    IsUserCount int NULL,
    WasUserCount int NULL,
    recordType smallint NULL,
    LockSN nvarchar(50) NULL,
    PollTime datetime NULL,
    LockIs varchar(max) NULL,
    IsTime datetime NULL,
    LockWas varchar(max) NULL,
    WasTime datetime NULL,
    UpdateTime datetime NULL)
GO
CREATE TABLE lsLog (
    lockSN nvarchar(50) NOT NULL,
    changeSeed int NOT NULL,
    eventID float NOT NULL,
    eventWhen datetime NOT NULL,
    eventWhat varchar(50) NOT NULL,
    eventActor varchar(20) NOT NULL,
    eventTarget varchar(20) NOT NULL,
    eventMore varchar(max) NOT NULL,
    Ready bit NOT NULL DEFAULT 0,
    CONSTRAINT IX_lsLog UNIQUE (lockSN, changeSeed, eventID))
GO
CREATE TABLE lsPasscodes (
    LockSN nvarchar(50) NOT NULL,
    Passcode varchar(64) NOT NULL,
    CONSTRAINT PK_lsPasscodes PRIMARY KEY (LockSN, Passcode))
GO
CREATE TABLE MfrAdminUsers (
    UID int IDENTITY(1,1) NOT NULL,
    Username nvarchar(50) NULL,
    Password nvarchar(50) NULL,
    Supervisor bit NOT NULL DEFAULT 0,
    CreateDateTime datetime NULL,
    ModifyDateTime datetime NULL,
    ModifyUser nvarchar(50) NULL,
    CONSTRAINT PK_MfrAdminUsers PRIMARY KEY (UID))
GO
CREATE TABLE Notifications (
    NotifyID int IDENTITY(1,1) NOT NULL,
    StatusID int NOT NULL,
    FirstSent datetime NOT NULL,
    Subject varchar(100) NOT NULL,
    Body varchar(max) NOT NULL,
    RepeatTime datetime NOT NULL,
    Status varchar(50) NOT NULL,
    AlertMore varchar(100) NOT NULL DEFAULT '',
    CONSTRAINT PK_Notifications PRIMARY KEY (NotifyID))
GO
-- Same columns in the same order as Notifications; no key.
CREATE TABLE NotificationsArchive (
    NotifyID int NOT NULL,
    StatusID int NOT NULL,
    FirstSent datetime NOT NULL,
    Subject varchar(100) NOT NULL,
    Body varchar(max) NOT NULL,
    RepeatTime datetime NOT NULL,
    Status varchar(50) NOT NULL,
    AlertMore varchar(100) NOT NULL)
GO
CREATE TABLE NotifiedRecipDevice (
    NRD_ID int IDENTITY(1,1) NOT NULL,
    NotifyID int NOT NULL,
    RecipID int NOT NULL,
    DeviceType varchar(20) NULL,
    DeviceNumber varchar(50) NULL,
    DateSent datetime NOT NULL,
    Message_ID varchar(16) NULL,
    Message_KEY varchar(50) NULL,
    Msg_Response_STATUS varchar(3) NULL,
    Msg_Response_DESC varchar(max) NULL,
    Query_Response_STATUS varchar(4) NULL,
    Query_Response_DESC varchar(max) NULL,
    RecipResponse varchar(max) NULL,
    CONSTRAINT PK_NotifiedRecipDevice PRIMARY KEY (NRD_ID))
GO
CREATE TABLE RecipDevice (
    RecipID int NOT NULL,
    DeviceType varchar(20) NOT NULL,
    DeviceNumber varchar(50) NOT NULL,
    DeviceActive bit NOT NULL DEFAULT 1,
    CONSTRAINT PK_RecipDevice PRIMARY KEY (RecipID, DeviceType))
GO
CREATE TABLE Recipients (
    RecipID int IDENTITY(1,1) NOT NULL,
    RecipName varchar(30) NOT NULL,
    Availability varchar(70) NOT NULL DEFAULT '',
    AvailableNow bit NOT NULL DEFAULT 0,
    Notes varchar(100) NULL,
    Deleted bit NOT NULL DEFAULT 0,
    [Global] bit NOT NULL DEFAULT 0,
    NotifyLevel smallint NOT NULL DEFAULT 0,
    NotifyOf varchar(20) NULL,
    CONSTRAINT PK_Recipients PRIMARY KEY (RecipID))
GO
CREATE TABLE Reminders (
    ReminderID int IDENTITY(1,1) NOT NULL,
    RemText varchar(100) NOT NULL,
    RemSegs varchar(200) NOT NULL DEFAULT '',
    EncodedTime varchar(50) NOT NULL DEFAULT '',
    Begins datetime NOT NULL DEFAULT (getdate()),
    Expires datetime NULL,
    Repeats smallint NOT NULL DEFAULT 0,
    CreatedBy varchar(50) NOT NULL DEFAULT '',
    ReloadDate datetime NULL,
    ModifiedBy varchar(50) NULL,
    CONSTRAINT PK_Reminders PRIMARY KEY (ReminderID))
GO
-- Report definitions are added with some columns only (frmMsgServiceConfig, frmReportDestinations).
CREATE TABLE ReportDef (
    RepID int IDENTITY(1,1) NOT NULL,
    RepTitle varchar(50) NOT NULL DEFAULT '',
    RepTypesFormats varchar(10) NOT NULL DEFAULT '',
    RepFreq tinyint NOT NULL DEFAULT 0,
    IncludeAll bit NOT NULL DEFAULT 0,
    TargetDay tinyint NOT NULL DEFAULT 0,
    TargetTime smallint NOT NULL DEFAULT 0,
    RepDue datetime NOT NULL DEFAULT (getdate()),
    Notes varchar(200) NOT NULL DEFAULT '',
    CONSTRAINT PK_ReportDef PRIMARY KEY (RepID))
GO
CREATE TABLE ReportDestination (
    RepID int NOT NULL,
    DestID int NOT NULL,
    CONSTRAINT PK_ReportDestination PRIMARY KEY (RepID, DestID))
GO
CREATE TABLE ReportLock (
    RepID int NOT NULL,
    LockSN nvarchar(50) NOT NULL,
    NextStartTimeAudit datetime NULL,
    NextStartTimeTemp datetime NULL,
    CONSTRAINT PK_ReportLock PRIMARY KEY (RepID, LockSN))
GO
CREATE TABLE ReportNarc (
    RepID int NOT NULL,
    ExpirationNotice smallint NULL,
    NextStartTimeUnusualUse datetime NULL,
    NextStartTimeUnaccountedFor datetime NULL,
    CONSTRAINT PK_ReportNarc PRIMARY KEY (RepID))
GO
-- LoginPW at the width of PatchDB's update 561.
CREATE TABLE ServiceProviders (
    ProviderID int IDENTITY(1,1) NOT NULL,
    ProviderName varchar(50) NOT NULL,
    ProviderType varchar(20) NOT NULL,
    LoginName varchar(30) NULL,
    LoginPW varchar(255) NULL,
    MiscObj varchar(max) NULL,
    URL varchar(150) NULL,
    CONSTRAINT PK_ServiceProviders PRIMARY KEY (ProviderID))
GO
CREATE TABLE TempLog (
    RecID int IDENTITY(1,1) NOT NULL,
    LockSN nvarchar(50) NOT NULL,
    LastRdgTime datetime NOT NULL,
    FirstRdgTime datetime NOT NULL,
    Readings varchar(max) NOT NULL,
    HighLimitK float NOT NULL,
    LowLimitK float NOT NULL,
    InPeriod smallint NOT NULL,
    OutPeriod smallint NOT NULL,
    TempAlarm bit NOT NULL,
    AuxAlarm bit NOT NULL DEFAULT 0,
    RdgPeriod smallint NOT NULL,
    NextHighLimitK float NOT NULL DEFAULT 0,
    NextLowLimitK float NOT NULL DEFAULT 0,
    CONSTRAINT PK_TempLog PRIMARY KEY (RecID))
GO
-- Users are added with the columns at hand (user import, EFI, lock server).
CREATE TABLE UserDef (
    UserID int IDENTITY(1,1) NOT NULL,
    DTRID int NOT NULL DEFAULT 0,
    UserName nvarchar(50) NOT NULL,
    PIN nvarchar(50) NOT NULL DEFAULT '',
    PINType nvarchar(50) NOT NULL DEFAULT '',
    FullName nvarchar(50) NOT NULL DEFAULT '',
    Company nvarchar(50) NOT NULL DEFAULT '',
    PassageMode bit NOT NULL DEFAULT 0,
    SuperLevel smallint NOT NULL DEFAULT 0,
    PINbased bit NOT NULL DEFAULT 0,
    DualPIN nvarchar(50) NOT NULL DEFAULT '',
    CreateDateTime datetime NOT NULL DEFAULT (getdate()),
    CreateUser nvarchar(50) NOT NULL DEFAULT '',
    ModifyDateTime datetime NULL,
    ModifyUser nvarchar(50) NULL,
    HistoryDateTime datetime NULL,
    HistoryUser nvarchar(50) NULL,
    Deleted bit NOT NULL DEFAULT 0,
    MiscObj varchar(max) NULL,
    CONSTRAINT PK_UserDef PRIMARY KEY (UserID))
GO
CREATE TABLE UserGroup (
    UserID int NOT NULL,
    GroupID int NOT NULL,
    CONSTRAINT PK_UserGroup PRIMARY KEY (UserID, GroupID))
GO
CREATE TABLE UserHistory (
    UserID int NOT NULL,
    UserName nvarchar(50) NOT NULL,
    PIN nvarchar(50) NOT NULL,
    ValidDateTime datetime NOT NULL,
    InvalidDateTime datetime NOT NULL,
    CONSTRAINT PK_UserHistory PRIMARY KEY (UserID, ValidDateTime))
GO
-- Same columns in the same order as AccessRights ("INSERT INTO zTmpAR SELECT * FROM AccessRights").
CREATE TABLE zTmpAR (
    UserID int NOT NULL,
    LatchID int NOT NULL,
    LockSN nvarchar(50) NOT NULL,
    SlotNum int NOT NULL,
    Deleted bit NOT NULL,
    Completed bit NOT NULL,
    Changed bit NOT NULL,
    CONSTRAINT PK_zTmpAR PRIMARY KEY (UserID, LatchID))
GO
-- The levels that 020 frmLogin.DbVerifiedCurrent and PatchDB.ApplyDbUpdates check (Constant.MinScriptLevel,
-- MinDbLevel), and the fate that PatchDB's update 554 adds.
INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('ScriptLevel', '553', getdate())
GO
INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('DbLevel', '566', getdate())
GO
-- The database's clock function, which 020 modGlobal.UpdateSystemForNewDb reads (NOW() would mean Access).
INSERT INTO DbKeys (DbKeyName, DbKeyValue, DbKeyDate) VALUES ('TimeFunction', 'GETDATE()', getdate())
GO
INSERT INTO Fates (Code, Description, Active, Deleted) VALUES ('7472', 'Transfer', 1, 0)
GO
-- The message providers that 020 frmMsgServiceConfig saves and turns off by name (022 NotifierController),
-- not yet set up (the SMTP settings as the form writes its defaults).
INSERT INTO ServiceProviders (ProviderName, ProviderType, LoginName, LoginPW, MiscObj, URL) VALUES ('TeleMessage', 'SMS', '', '', '', '')
GO
INSERT INTO ServiceProviders (ProviderName, ProviderType, LoginName, LoginPW, MiscObj, URL) VALUES ('SMTP Server', 'SMTP', '', '', '26{AuthMethod=$Autodetect}21{EncryptType=$None}17{FromAddress=$}14{FromName=$}14{SmtpHost=$}14{SmtpPort=$}15{TimeOut=%30}', '')
GO
