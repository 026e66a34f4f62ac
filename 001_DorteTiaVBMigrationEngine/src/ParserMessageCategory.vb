''' <summary>
''' Defines the category of generated Messages.
''' </summary>
Public Enum ParserMessageCategory
    Info = 61441
    ''' <summary>
    ''' Warning categories step by 16 from 61444 (hex F004), keeping the low four bits at 4.
    ''' </summary>
    Warning = 61444
    OutdatedProjectWarning = 61460
    PragmaWarning = 61476
    TypeLibWarning = 61492
    BinaryParsingWarning = 61508

    ''' <summary>
    ''' Error categories step by 16 from 61704 (hex F108), keeping the low four bits at 8.
    ''' </summary>
    [Error] = 61704
    ParsingError = 61720
    GenerationError = 61736
    ResourceError = 61752
    TypeLibError = 61768
    PragmaError = 61784
    WriteError = 61800
    UserAbortedError = 61816

End Enum
