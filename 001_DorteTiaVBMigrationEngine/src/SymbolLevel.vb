''' <summary>
''' Defines the maximum Analysis level to be performed in an Analysis.
''' </summary>
Public Enum SymbolLevel
    ''' <summary>
    ''' Analysis is concerned with projects only.
    ''' </summary>
    Project
    ''' <summary>
    ''' Analysis encompasses all Items.
    ''' </summary>
    ProjectItem
    ''' <summary>
    ''' Analysis includes class members.
    ''' </summary>
    ClassMember
End Enum
