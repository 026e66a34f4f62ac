''' <summary>
''' Represents a object that supports restoration from Access database
''' </summary>
Public Interface iAccess
    ''' <summary>
    ''' Read-only, so callers can get the TableStruct but cannot replace it through this interface.
    ''' </summary>
    ReadOnly Property TableStruct() As TableStruct
End Interface
