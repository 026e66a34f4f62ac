Partial Friend Class frmManufacturer
    ''' <summary>The label print modes of a preset (PrintMode column: 1 old way, 2 new way, 3 custom).</summary>
    Private Enum EnumPrintStyles As Short
        OldWay = 1
        NewWay = 2
        Custom = 3
    End Enum

    ''' <summary>The lock family column of older presets (2 DortaTro, 3 eLock2 lockers), see FixLockFam.</summary>
    Private Enum EnumCustodialFuncType As Short
        Dortatro = 2
        Locker = 3
    End Enum
End Class
