''' <summary>
''' Defines the possible values of the #If preprocessor directives.
''' </summary>
Public Enum IfState
    ''' <summary>
    ''' The brackets escape keywords. The values are 0, 1 and 2 in order.
    ''' </summary>
    [True]
    [False]
    Complete
End Enum
