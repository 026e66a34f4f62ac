''' <summary>
''' Holds one TCP message with its direction and local creation time, and formats it as a
''' timestamped log line.
''' </summary>
Public Class TcpEvent
    Public Type As TcpEventType
    Public Msg As String
    Public Timestamp As Date

    Public Sub New(msgText As String, eventType As TcpEventType)
        Me.Msg = msgText
        Me.Type = eventType
        Me.Timestamp = Now
    End Sub

    Public Overrides Function ToString() As String
        ' Any event type other than Received is labelled Tx.
        Dim s = If(Type = TcpEventType.Received, "Rx", "Tx")
        Return $"[{Timestamp.ToString("HH:mm:ss.fff")}] {s}: {Msg}"
    End Function
End Class
