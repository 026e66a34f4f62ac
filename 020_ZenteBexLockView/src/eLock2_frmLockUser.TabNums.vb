Partial Friend Class eLock2_frmLockUser
    ''' <summary>Indexes of SSTab1's pages: "User Editor" is page 0, "Group Editor" page 3.</summary>
    Private Enum eTabNums As Short
        TabUser = 0
        TabGroup = 3
    End Enum
End Class
