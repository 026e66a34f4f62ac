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

    ''' <summary>The eLock2 family column of older presets (el2Family; 0 none), see FixEl2Fam.</summary>
    Private Enum EnumEl2LockFamily As Short
        Galletec = 1
        StdLogic = 2
        MMI = 3
        eLock3 = 4
        eLockPro = 5
    End Enum

    ''' <summary>The wait GetExclusiveMode gives a lock on the programmer's USB (as ReadFwMetaData's twin passes 4).</summary>
    Private Enum ProgrammerType As Short
        Usb = 4
    End Enum

    ''' <summary>The wireless modules of 021's WifiModuleType, in its order (the RadioType index).</summary>
    Private NotInheritable Class WiFiModuleHelper
        Public Shared ReadOnly WifiModules = [Enum].GetNames(GetType(IxlaLix.Helper.WifiModuleType)).Select(Function(n) New With {.Label = n}).ToArray()
    End Class
End Class
