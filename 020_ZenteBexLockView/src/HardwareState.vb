''' <summary>
''' Hardware state/flags
''' </summary>
Public Enum HardwareState
    ''' <summary>
    ''' Each value is a separate power of two, so several states can be Or-ed together.
    ''' </summary>
    TempPresent = 1
    NetPresent = 2
    TempEnabled = 4
    NetEnabled = 8
    NetNorvirel = 16
    ''' <summary>
    ''' &amp;H80 is bit 7 (128); bits 5 and 6 (32 and 64) have no name here.
    ''' </summary>
    JP_BIT = &H80
End Enum
