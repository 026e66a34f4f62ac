''' <summary>
''' Defines how lines marked as not supported must be emitted.
''' </summary>
Public Enum MigrationMode
    ''' <summary>
    ''' The brackets escape the On keyword. On is 0 and is the default for an unset field.
    ''' </summary>
    [On]
    Off
    Remarks
    Uncomment
End Enum
