-- batch.tpl, the template of the manufacturing database (Create New Manufacturing Database copies
-- it): the Locks table as frmManufacturer writes it (StoreMfrDbRecord, the merge) and reads it
-- (SelectFromLocks), with the PresetID and PresetDbPath columns that VerifyManufDbUpdated adds to an
-- older one. The build makes the template from this text (an Access database here is a SQLite file,
-- see stubs/AccessOdbcSetup).
CREATE TABLE Locks (
    SerialNumber TEXT, LockType TEXT, PassCode TEXT, REG_Reset TEXT, ALL_Reset TEXT,
    MasterKey TEXT, MasterKey_Supervisor BIT, PasscodeDate TEXT, ManufactureDate TEXT,
    FirmwareDate TEXT, FirmwareState TEXT, Company TEXT, CompanyShipDate TEXT,
    PresetID SMALLINT, PresetDbPath TEXT(255));
