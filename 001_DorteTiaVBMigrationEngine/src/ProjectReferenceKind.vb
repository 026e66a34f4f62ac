''' <summary>
''' Defines the type of Project Reference.
''' </summary>
Public Enum ProjectReferenceKind As Short
    ''' <summary>
    ''' Not yet resolved.
    ''' </summary>
    Unknown
    ''' <summary>
    ''' Unknown is 0, so a reference stays Unknown until given a kind.
    ''' </summary>
    VBLibrary
    TypeLib
    Project
End Enum
