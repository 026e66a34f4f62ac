''' <summary>
''' Defines different notifier states.
''' </summary>
Public Enum NotifierState
    ''' <summary>
    ''' Never = 0 is the default for an unassigned state. Compare against names, not list position.
    ''' </summary>
    Never = 0
    Active = 1
    Dead = 2
    Dying = 3
End Enum
