Partial Friend Class eLock2_frmReadWrite
    ''' <summary>Indexes of SSTab1's pages: "Read Slots" (the lock's user slots) is page 1, "Audit Trail"
    ''' (audit trail, temperature logs button and auto-archive) page 2.</summary>
    Private Enum StabMain As Short
        UeLock = 1
        TempLogs = 2
        AutoArchive = 2
    End Enum
End Class
