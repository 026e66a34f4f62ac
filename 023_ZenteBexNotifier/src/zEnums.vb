''' <summary>
''' ImportErrType values are distinct powers of two, so they can combine as flags. UserState numbers
''' from zero.
''' </summary>
Public Enum ImportErrType

    ERROR_FREE = 0
    FILE_REJECT = 1
    USER_REJECT = 2
    USER_IMPORT_ERROR = 4
    ACCESS_GRANT_ERROR = 8
    EFI_FAILURE = 16
    UNUSED_TYPE_C = 32
    UNUSED_TYPE_B = 64
    UNDEFINED_ERROR = 128

End Enum

Public Enum UserState

    USER_DUPLICATE
    USER_MISMATCH
    USER_PIN_CHANGE
    USER_EXISTS
    USER_NEW

End Enum
