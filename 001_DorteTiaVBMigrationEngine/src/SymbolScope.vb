''' <summary>
''' Defines the Scope of a Component Symbol.
''' </summary>
Public Enum SymbolScope As Short
    ''' <summary>
    ''' Stored as Short. None is 0 and is the default of an unset scope.
    ''' </summary>
    None
    [Public]
    [Friend]
    [Private]
End Enum
