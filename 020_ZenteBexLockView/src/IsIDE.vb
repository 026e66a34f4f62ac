Module modIsIDE
    ''' <summary>True when LockView runs under a debugger (the development environment).</summary>
    Public Function IsIDE() As Boolean
        Return Debugger.IsAttached
    End Function
End Module
