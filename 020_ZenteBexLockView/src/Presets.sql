-- Presets.tpl, the template of the manufacturing screen's configuration database (Create New
-- Configuration Database copies it): the Presets table as frmManufacturer reads and writes it
-- (SavePreset, PopulateForm, SelectFromPresets, UpgradeLockSelector). The build makes the template
-- from this text (an Access database here is a SQLite file, see stubs/AccessOdbcSetup).
CREATE TABLE Presets (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    PresetName TEXT, Description TEXT, DateModified DATETIME, Archived BIT,
    FRC TEXT, cmbFRC TEXT, MK TEXT, cmbMK TEXT, Random BIT, MKS BIT,
    CardDeviceSnap INTEGER, Volume INTEGER, Tilt INTEGER, chkLockOut BIT, CardDeviceEl2 INTEGER,
    LockType INTEGER, PoundNewUser BIT, LockOut TEXT, Volts TEXT, SD TEXT, Customer TEXT,
    ReprintLabel BIT, Labels INTEGER, AddUsers BIT,
    User0 TEXT, cmbUser0 TEXT, chkUser0 BIT, User1 TEXT, cmbUser1 TEXT, chkUser1 BIT,
    User2 TEXT, cmbUser2 TEXT, chkUser2 BIT, User3 TEXT, cmbUser3 TEXT, chkUser3 BIT,
    User4 TEXT, cmbUser4 TEXT, chkUser4 BIT,
    AdjustTime BIT, TimeIndex INTEGER, PrintMode INTEGER, PrintWhat TEXT,
    LockFamily INTEGER, el2Family INTEGER, ManufDbPath TEXT);
