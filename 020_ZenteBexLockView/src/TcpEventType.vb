''' <summary>
''' Defines TCP event types
''' </summary>
Public Enum TcpEventType
    ''' <summary>
    ''' Received = 0, so an unassigned TcpEventType reads as Received.
    ''' </summary>
    Received = 0
    Sent = 1
End Enum
