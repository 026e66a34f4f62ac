''' <summary>
''' Holds a 64-bit Windows FILETIME as low and high 32-bit halves.
''' </summary>
Friend Structure FILETIME
    Public lLowDateTime As Integer
    Public lHighDateTime As Integer
End Structure
