''' <summary>
''' Immutable server-queue message holding its type, lock name and text, plus a stack trace with
''' file and line information captured when it is built.
''' </summary>
Public Class clsServQueueInfo
    Public ReadOnly messageType As enumServQueueMsg
    Public ReadOnly theLock As String
    Public ReadOnly msg As String
    Public ReadOnly stacktrace As String
    Public Sub New(ByVal messageType As enumServQueueMsg, ByVal theLock As String, ByVal msg As String)
        Me.messageType = messageType
        Me.theLock = theLock
        Me.msg = msg
        Me.stacktrace = (New StackTrace(True)).ToString
    End Sub
End Class
