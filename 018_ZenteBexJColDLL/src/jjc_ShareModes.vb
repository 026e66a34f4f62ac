''' <summary>
''' Three sharing states, stored as the values 0, 1 and 2.
''' </summary>
Public Enum jjc_ShareModes
    unshared = 0
    mutable = 1
    sharedimmutable = 2
End Enum
