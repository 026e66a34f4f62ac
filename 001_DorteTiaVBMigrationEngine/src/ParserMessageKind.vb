''' <summary>
''' Defines the type of generated Messages.
''' </summary>
Public Enum ParserMessageKind
    Info
    Warning
    Issue
    ''' <summary>
    ''' The brackets escape a keyword. Members are numbered 0 to 5 by position.
    ''' </summary>
    [Error]
    Exception
    Failure
End Enum
