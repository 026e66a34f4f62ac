''' <summary>
''' Members fall into three groups: solution, project and project item. Each group lists its
''' stages in the same order.
''' </summary>
Public Enum OperationType
    ''' <summary>
    ''' Processes all the Solution's assemblies and opens them all for processing.
    ''' </summary>
    SolutionRead
    ''' <summary>
    ''' Scans (for unsupported language features, coding and maintanability issues) all the Solution's assemblies.
    ''' </summary>
    SolutionParsed
    ''' <summary>
    ''' Assembles the code blocks and elaborates the Statements in all the Solution's assemblies and/or projects.
    ''' </summary>
    SolutionParseStatementsCompleted
    ''' <summary>
    ''' Resolves the direct dependencies between all the Solution's projects.
    ''' </summary>
    SolutionCreateProjectReferencesCompleted
    ''' <summary>
    ''' Identifies the types of all the symbols defined in the Solution items based on their direct syntax only.
    ''' </summary>
    SolutionResolveSymbolTypesCompleted
    ''' <summary>
    ''' Elaborates all the Expressions and identifies the types of the remaining symbols.
    ''' </summary>
    SolutionParseExpressionsCompleted
    ''' <summary>
    ''' Converts the Solution's Item into .NET format.
    ''' </summary>
    SolutionConvertCompleted
    ''' <summary>
    ''' Renders and writes all the Solution's Items.
    ''' </summary>
    SolutionWritten
    ''' <summary>
    ''' Processes all the Project's Item and issues the relative events.
    ''' </summary>
    ProjectRead
    ''' <summary>
    ''' Scans (for unsupported language features, coding and maintanability issues) all the Project's items.
    ''' </summary>
    ProjectParsed
    ''' <summary>
    ''' Assembles the code blocks and elaborates the Statements for the Project's items.
    ''' </summary>
    ProjectParseStatementsCompleted
    ''' <summary>
    ''' Resolves the Project References and creates the Symbol Lists for the Project Items.
    ''' </summary>
    ProjectCreateProjectReferencesCompleted
    ''' <summary>
    ''' Identifies the types of all the symbols defined in the Project items based on their direct syntax only.
    ''' </summary>
    ProjectResolveSymbolTypesCompleted
    ''' <summary>
    ''' Elaborates all the Expressions and completes the type-identification for the items's Symbol List.
    ''' </summary>
    ProjectParseExpressionsCompleted
    ''' <summary>
    ''' Converts the Project's Items into .NET format.
    ''' </summary>
    ProjectConvertCompleted
    ''' <summary>
    ''' Renders and writes all the Project's Items.
    ''' </summary>
    ProjectWritten
    ''' <summary>
    ''' The code is assembled and the Statements elaborated.
    ''' </summary>
    ProjectItemRead
    ''' <summary>
    ''' Scans for unsupported language features, coding and maintanability issues.
    ''' </summary>
    ProjectItemParsed
    ''' <summary>
    ''' Assembles the code blocks and elaborates the Statements for the Project's items.
    ''' </summary>
    ProjectItemParseStatementsCompleted
    ''' <summary>
    ''' Identifies the types of all the symbols defined in the Project item based on their direct syntax only.
    ''' </summary>
    ProjectItemResolveSymbolTypesCompleted
    ''' <summary>
    ''' Elaborates all the Expressions and identifies the types of the remaining symbols.
    ''' </summary>
    ProjectItemParseExpressionsCompleted
    ''' <summary>
    ''' converts the Project's Items into .NET format.
    ''' </summary>
    ProjectItemConvertCompleted
End Enum
