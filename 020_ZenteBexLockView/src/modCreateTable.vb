''' <summary>
''' Holds CREATE TABLE statements as string constants. EntryLogArchive comes in two dialects that
''' match column for column: the SQL Server form uses int, nvarchar/varchar and datetime, while the
''' Access form uses LONG, TEXT(n) and DATETIME. In both, only RecordID and LockSN are NOT NULL;
''' Status is 200 characters wide, LockSN 16, and the other text columns 50. TempLog exists only in
''' Access form. It has an AUTOINCREMENT RecID, a MEMO column for readings, SINGLE limits and SHORT
''' periods, and every column is NOT NULL.
''' </summary>
Module modCreateTable
    Public Const CREATE_TempLog_ACCESS = "CREATE TABLE" & _
            " TempLog(  RecID AUTOINCREMENT," & _
            "  LockSN TEXT(16) NOT NULL," & _
            "  LastRdgTime DATETIME NOT NULL," & _
            "  FirstRdgTime DATETIME NOT NULL," & _
            "  Readings MEMO NOT NULL," & _
            "  HighLimitK SINGLE NOT NULL," & _
            "  LowLimitK SINGLE NOT NULL," & _
            "  InPeriod SHORT NOT NULL," & _
            "  OutPeriod SHORT NOT NULL," & _
            "  TempAlarm YESNO NOT NULL," & _
            "  RdgPeriod SHORT NOT NULL)"


    Public Const CREATE_ELA_SQL = "CREATE TABLE EntryLogArchive(" & _
           "   RecordID int NOT NULL," & _
           "   SessionID nvarchar(50) NULL," & _
           "   Username nvarchar(50) NULL," & _
           "   TypeofAccess nvarchar(50) NULL," & _
           "   AccessCodeUsed nvarchar(50) NULL," & _
           "   Status varchar(200) NULL," & _
           "   StatusCode nvarchar(50) NULL," & _
           "   ExtraData nvarchar(50) NULL," & _
           "   DateOfEntry datetime NULL," & _
           "   TimeOfEntry datetime NULL," & _
           "   LockSN varchar(16) NOT NULL)"

    Public Const CREATE_ELA_ACCESS = "CREATE TABLE" & _
            " EntryLogArchive(   RecordID LONG NOT NULL," & _
            "   SessionID TEXT(50) NULL," & _
            "   Username TEXT(50) NULL," & _
            "   TypeofAccess TEXT(50) NULL," & _
            "   AccessCodeUsed TEXT(50) NULL," & _
            "   Status TEXT(200) NULL," & _
            "   StatusCode TEXT(50) NULL," & _
            "   ExtraData TEXT(50) NULL," & _
            "   DateOfEntry DATETIME NULL," & _
            "   TimeOfEntry DATETIME NULL," & _
            "   LockSN TEXT(16) NOT NULL" & _
            ")"

End Module
