''' <summary>
''' Defines the type of the solution project.
''' </summary>
Public Enum ProjectKind As Short
    ''' <summary>
    ''' Stored as Short. Exe is 0, so an unset value reads as Exe.
    ''' </summary>
    Exe
    ActiveXExe
    ActiveXDll
    Control
End Enum
