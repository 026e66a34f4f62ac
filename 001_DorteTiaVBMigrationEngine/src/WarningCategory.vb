''' <summary>
''' Defines the categories of the Parsing Warnings.
''' </summary>
Public Enum WarningCategory
    ''' <summary>
    ''' Syntax is 0, so an unset category reads as Syntax.
    ''' </summary>
    Syntax
    Language
    CodeAnalysis
    Library
End Enum
