''' <summary>
''' Represents the access parameters for the current code.
''' </summary>
<Obsolete("")>
Public Structure AccessParams
    ''' <summary>
    ''' The Obsolete message is empty, so every use raises a build warning with no guidance
    ''' text.
    ''' </summary>
    Public Compatible As Boolean
    Public HasAccess As Boolean
    Public Deleted As Boolean
    Public Completed As Boolean
    Public Changed As Boolean
End Structure
